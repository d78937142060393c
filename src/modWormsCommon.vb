''' <summary>
''' Converts between the ".3DW" number scale and plain counts by stepping both scales together from
''' an offset of 16000. While CurStep is at least 1, each step adds 1 to the plain value and CurStep
''' to the other. Whenever isBase2 accepts the new plain value, the step becomes 256/(2·value). The
''' Test routines repeat these loops with Decimal and show the result in a message box.
''' </summary>
Friend Module modWormsCommon
    'Funktionen zum Umrechnen von Wormszahlen in Normalzahlen und umgekehrt

    Friend Const LongCalcMax As Long = 9205357638345293824

    ''' <summary>
    ''' Example: 16000 or less gives 0, and anything from 16001 to 16256 gives 1, because the first
    ''' step already reaches 16256.
    ''' </summary>
    Friend Function Worm2Norm(ByVal Value As Integer) As Long
        'Wandelt die '.3DW-'Zahl in eine 'normale' Zahl

        Dim CurStep As Double = 256
        Dim CurWormsValue As Double = 16000
        Dim CurNormalValue As Long = 0

        ' 49024 is what Norm2Worm returns for LongCalcMax, so it maps straight back. Other values
        ' above 25727 are clamped after a warning.
        If Value = 49024 Then 'CalcMax angefragt?
            CurWormsValue = Value
            CurNormalValue = LongCalcMax
        ElseIf Value > 25727 Then 'Überlauf verhindern
            MsgBox("Value " & Value & " is not calculatable!", MsgBoxStyle.Critical, "Error")
            Value = 25727
        End If

        While CurWormsValue < Value
            'Rechenschritt ausführen
            If CurStep >= 1 Then
                CurNormalValue += 1
                CurWormsValue += CurStep
            Else
                ' Once the step is below 1, each unit on the ".3DW" scale adds 1/CurStep to the
                ' plain value.
                CurNormalValue += (1 / CurStep)
                CurWormsValue += 1
            End If

            If isBase2(CurNormalValue) Then CurStep = 256 / (CurNormalValue * 2)
        End While
        Return CurNormalValue
    End Function

    Friend Function Norm2Worm(ByVal Value As Long) As Long
        'Wandelt die 'normale' Zahl in eine .3DW(xml) '-Zahl()

        Dim CurStep As Double = 256
        Dim CurWormsValue As Double = 0
        Dim CurNormalValue As Long = 0

        ' The loop is skipped, so the result is 33024+16000 = 49024.
        If Value >= LongCalcMax Then 'Überlauf verhindern
            CurWormsValue = 33024
            Value = 0
        End If

        While CurNormalValue < Value
            'Rechenschritt ausführen
            If CurStep >= 1 Then
                CurNormalValue += 1
                CurWormsValue += CurStep
            Else
                CurNormalValue += (1 / CurStep)
                CurWormsValue += 1
            End If

            If isBase2(CurNormalValue) Then CurStep = 256 / (CurNormalValue * 2)
        End While
        ' Counting starts at 0, so the offset is added here; for example, Norm2Worm(1) gives
        ' 16256.
        Return CurWormsValue + 16000
    End Function

    Friend Sub Worm2NormTest(ByVal Value As Integer)
        'Wandelt die '.3DW-'Zahl in eine 'normale' Zahl

        Dim CurStep As Double = 256
        Dim CurWormsValue As Double = 16000
        Dim CurNormalValue As Decimal = 0

        ' Unlike Worm2Norm, this loop has no clamp or special case.
        While CurWormsValue < Value
            'Rechenschritt ausführen
            If CurStep >= 1 Then
                CurNormalValue += 1
                CurWormsValue += CurStep
            Else
                CurNormalValue += (1 / CurStep)
                CurWormsValue += 1
            End If


            If isBase2(CurNormalValue) Then CurStep = 256 / (CurNormalValue * 2)
        End While
        MsgBox("Worm2Norm: " & Value & " -> " & CurNormalValue)
    End Sub

    Friend Sub Norm2WormTest(ByVal Value As Decimal)
        'Wandelt 'Normale' Zahlen in die '.3DW'-Zahl

        Dim CurStep As Double = 256
        Dim CurWormsValue As Double = 0
        Dim CurNormalValue As Decimal = 0

        While CurNormalValue < Value
            'Rechenschritt ausführen
            If CurStep >= 1 Then
                CurNormalValue += 1
                CurWormsValue += CurStep
            Else
                CurNormalValue += (1 / CurStep)
                CurWormsValue += 1
            End If

            If isBase2(CurNormalValue) Then CurStep = 256 / (CurNormalValue * 2)
        End While
        MsgBox("Norm2Worm: " & Value & " -> " & CurWormsValue + 16000)
    End Sub

End Module
