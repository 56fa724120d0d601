<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>Answers the modal boxes and dialogs that a call shows, as the user would.</summary>
Friend Module Dialoge

    ''' <summary>Runs aktion; closes each box it shows and hands any other dialog to antwort.
    ''' Returns the modal forms in the order shown.</summary>
    Friend Function Modale(aktion As Action, Optional antwort As Action(Of Form) = Nothing) As List(Of Form)
        Dim gezeigt As New List(Of Form)
        Using t As New Timer With {.Interval = 50}
            AddHandler t.Tick, Sub()
                                   Dim f = Application.OpenForms(Application.OpenForms.Count - 1)
                                   If Not f.Modal OrElse gezeigt.Contains(f) Then Return
                                   gezeigt.Add(f)
                                   If Meldung(f) IsNot Nothing OrElse antwort Is Nothing Then f.Close() Else antwort(f)
                               End Sub
            t.Start()
            aktion()
        End Using
        Return gezeigt
    End Function

    ''' <summary>The text of a message box; Nothing for another form.</summary>
    Friend Function Meldung(f As Form) As String
        Dim feld = f.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance)
        Return If(feld Is Nothing, Nothing, CStr(feld.GetValue(f)))
    End Function

    ''' <summary>Runs aktion and returns what it wrote to standard output.</summary>
    Friend Function Ausgabe(aktion As Action) As String
        Dim alt = Console.Out
        Dim neu As New IO.StringWriter
        Console.SetOut(neu)
        Try
            aktion()
        Finally
            Console.SetOut(alt)
        End Try
        Return neu.ToString()
    End Function

End Module
