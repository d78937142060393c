Public Module modW3DContainer
    'enthält für jede Section notwendige Variablen, Tags und Values
    'Die Tags bleiben im Text, sind aber so in eine Struktur zu bringen.
    'Sinnvoll wäre ein tiefer bzw. höherer Baum, welcher die Tags und die SubTags widerspiegelt.

    ' W3DPackage.Data ist der gesamte Text, aus welchem nicht mehr gelöschen oder hinzugefügt wird.
    ' Darin sind die Tags und Werte, sowie die noch graphischen Elemente.
    ' Alles für Graphik wird direkt im Text gemacht, denn die Elemente, die also gehandhabt werden sollen immer im
    ' Container sind, werden dort auch direkt angepasst, was in der Regel bedeutet, dass ein Wertenamen und/oder Wert
    ' geändert wird.

    'W3DPackage.Container ist eine erste stufe, darin sind die Container, welche die Namen kennen. Normalerweise wird mit
    'Anpassen der Einstellungen auch der Name angepasst, wobei der alte Name verloren geht. Auch die Reihenfolge kann und
    'wird sich ändern, allerdings ist die ID stabil, damit die genaue Position in der Datei(Data)(Absolute Position) erhalten bleibt.

    'Niemals Variablen löschen! Restliche Variablen reihen aufrücken. Bei Werten wird es jedoch umgekehrt gemacht, diese beenden allerdings erst mit dem Ende

    'dh. Es wird immer klar sein, welche Variablen wieviele Werte enthalten!

    'Properties sind:
    '   ID: Eindeutige ID, in welchem die Position der Variable (Stelle im Array) erhalten bleibt
    '   ValueCount: Anzahl der Werte
    '   Name: Name, wird in Data beim Verlassen angepasst, Data soll NICHT direkt angepasst werden!

    Public Structure aVariable
        ''' <summary>
        ''' Structures have no parameterless constructor, so Values stays Nothing until Initialize
        ''' is called. Value and SetValue both need it.
        ''' </summary>
        Public ID As Integer 'Gibt die Postition der Variable an
        Public Name As String
        Public Values As Collection 'Werten speicher
        Public isOneTag As Boolean
        Public TagID As Integer ' Tagnummer für die ganze Beschreibung
        '&0 -> su, sr, ss?
        '&1
        '   Variablen: f od d d f s s
        '   Werte: 1;..;1';..; ..;2;..;3;Inhalt 
        '   Aufbau: 1;2;3;Inhalt      Mit geordnete Variablen und Werten, allerdings kann der Inhalt, innerhalb der '' Leer sein
        '&2 
        '   Variablen: d f s s 
        '   Werte: 1';..; ..;2;..;3:Inhalt 
        '   Aufbau: 0;1;2;3:Inhalt      Genauso wie bei &1, nur das die erste Zahl entfällt
        '&n
        '   Variablen: f s d f s s 
        '   Werte: ':Inhalt ';..; ..;1;..;1';..; ..;2;..;3:Inhalt' 
        '   Aufbau: :Inhalt             Mit geordnete Variablen und Werten, allerdings kann der Inhalt, innerhalb der '' Leer sein

        '&d wobei & eine grosse Zahl oder Sternchen ist und d 1,2 oder 3 ist!

        Public Sub Initialize()
            Values = New Collection 'Werten speicher
        End Sub


        ''' <summary>
        ''' ValueID is 1-based. When it exceeds the count, the getter falls through and returns
        ''' Nothing.
        ''' </summary>
        Public ReadOnly Property Value(Optional ByVal ValueID As Integer = 1) As String
            'Liefert einen Wert
            Get
                If Me.Values.Count >= ValueID Then
                    Return CStr(Me.Values(ValueID).Value)
                End If
            End Get
        End Property

        ''' <summary>
        ''' There is no bounds check here, so a ValueID outside 1..Count raises an error from the
        ''' Collection.
        ''' </summary>
        Public Sub SetValue(ByVal NewValue As String, Optional ByVal ValueID As Integer = 1)
            Me.Values(ValueID).Value = NewValue
        End Sub

    End Structure

    ''' <summary>
    ''' A value type: a Collection holds a boxed copy, so changing a local variable after Add does
    ''' not change the stored item.
    ''' </summary>
    Public Structure aValueS
        Public ID As Integer 'Gibt die Postition des Wertes an
        Public Name As String
        Public Value As String

        Public Sub SetValue(ByVal NewValue As String)
            Value = NewValue
        End Sub

    End Structure


End Module
