' Helpers for random integers, percentage-based coin flips, real roots and power-of-two tests.
' Errors are reported in message boxes rather than raised.
Option Explicit On

Module modMath

    '>>Return random variable between Max and Min<<
    Friend Function Random(ByRef Min As Object, ByRef Max As Object) As Object
        ' Rnd lies in [0,1) and Int floors, so Min=1 and Max=100 give integers from 1 to 100; the
        ' Object operands are combined late-bound.
        Return Int((Max - Min + 1) * Rnd() + Min)
    End Function

    '>>Returns True / False depending on the Percentage parameter<<
    Friend Function isRandom(Optional ByRef Percentage As Short = 50) As Boolean
        ' Percentage is ByRef, so the clamping also changes the caller's variable.
        If Percentage < 0 Then Percentage = 0
        If Percentage > 100 Then Percentage = 100

        ' With Percentage=30, draws 1 to 30 return True, which is about 30% of draws.
        Dim RandomValue As Short = CShort(Random(1, 100))

        If RandomValue > Percentage Then Return False
        If RandomValue <= Percentage Then Return True
    End Function

    Friend Function Wurzel(ByVal Number As Double, ByVal aWurzel As Double) As Double
        ' This returns the aWurzel-th root of Number; after an error box the function returns 0,
        ' the Double default.
        If aWurzel = 0 Then MsgBox("Root is Zero!", MsgBoxStyle.Critical, "Root Calculation Error") : Exit Function

        Select Case System.Math.Sign(Number)
            Case 0
                Select Case System.Math.Sign(aWurzel)
                    Case -1
                        MsgBox("Root Calculation Error!", MsgBoxStyle.Critical, "Root Calculation Error")
                    Case 1
                        Return 0
                End Select
            Case 1
                Return Math.Pow(Math.Abs(Number), (1 / aWurzel))
            Case -1
                If aWurzel > 0 Then
                    ' CLng rounds the root before the odd test, so a root of 2.6 counts as odd; -8
                    ' with root 3 gives -2.
                    Select Case CLng(System.Math.Abs(aWurzel)) And 1
                        Case 0
                            MsgBox("Root Calculation Error!", MsgBoxStyle.Critical, "Root Calculation Error")
                        Case 1
                            Return -Math.Pow(Math.Abs(Number), (1 / aWurzel))
                    End Select
                Else : Return -Math.Pow(Math.Abs(Number), (1 / aWurzel))
                End If
        End Select

    End Function


    '>>Return True / False depending whether Value is of the power of two<<
    Friend Function isBase2(Value As Long) As Boolean
        ' Values whose base-2 logarithm has no fractional part pass, for example 8 gives 3; 1 and
        ' 2 also pass through the range check.
        If (Math.Log(Value, 2) Mod 1 = 0) Or (Value <= 2 And Value >= 1) Then Return True
        Return False
    End Function

End Module
