' Shares one DrawMaster instance across the program and inverts colors.
Option Strict On
Option Explicit On

Friend Module modGraph

    Friend Graph As New DrawMaster

    Friend Function Negative(ByVal theColor As Color, Optional ByVal NeverZero As Boolean = False) As Color
        If Not NeverZero Then
            ' NeverZero gives 256 minus each channel, capped at 255, so 0 and 1 both map to 255.
            Negative = Color.FromArgb(255 - theColor.R, 255 - theColor.G, 255 - theColor.B)
        Else : Negative = Color.FromArgb(Math.Min(255, 256 - theColor.R), Math.Min(255, 256 - theColor.G), Math.Min(255, 256 - theColor.B))
        End If
    End Function

End Module
