Public Class AccessDemoTests

    Private Shared Function Knopf(f As Form, name As String) As Button
        Return CType(f.Controls(name), Button)
    End Function

    ''' <summary>Presses "Access aufrufen" with the given database as Test.mdb beside the running
    ''' program; returns the stand-in's lines and the boxes shown.</summary>
    Private Shared Function AccessAufrufen(datenbank As String, ByRef boxen As List(Of Form)) As String
        Dim ziel = IO.Path.Combine(Application.StartupPath, "Test.mdb")
        IO.File.WriteAllText(ziel, datenbank)
        Dim gezeigt As List(Of Form) = Nothing
        Try
            Using f As New AccessDemo.Form1
                f.Show()
                ' Modale's timer closes the error box from Button1_Click, which would otherwise
                ' block PerformClick.
                AccessAufrufen = Ausgabe(Sub() gezeigt = Modale(Sub() Knopf(f, "Button1").PerformClick()))
            End Using
        Finally
            ' Test.mdb is deleted even if the click throws, so no later test reads a leftover
            ' file.
            IO.File.Delete(ziel)
        End Try
        boxen = gezeigt
    End Function

    <Fact>
    Public Sub StartZeigtDasFensterUndBeendenSchliesstEs()
        Using f As New AccessDemo.Form1
            f.Show()
            Assert.Equal("Access Demo", f.Text)
            Assert.Equal("Access aufrufen", Knopf(f, "Button1").Text)
            Assert.Equal("Beenden", Knopf(f, "Button2").Text)
            Knopf(f, "Button2").PerformClick()
            ' Close on a shown modeless form disposes it, but either outcome counts as closed.
            Assert.True(f.IsDisposed OrElse Not f.Visible)
        End Using
    End Sub

    <Fact>
    Public Sub AccessAufrufenOeffnetDasFormularUndBeschriftetEs()
        Dim boxen As List(Of Form) = Nothing
        ' The Test.mdb copied to the output folder must contain the form "Bericht aufrufen" with
        ' the control "Befehl1".
        Dim zeilen = AccessAufrufen(IO.File.ReadAllText(IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Test.mdb")), boxen)
        Assert.Contains("Access: Visible = True", zeilen)
        Assert.Contains("Access: Formular 'Bericht aufrufen' geöffnet", zeilen)
        Assert.Contains("Access: Formular 'Bericht aufrufen', Caption = Access-Automation mit Visual Basic 2010", zeilen)
        Assert.Contains("Access: Steuerelement 'Befehl1', Caption = Report aufrufen", zeilen)
        ' Marshal.ReleaseComObject needs a real COM object: the known error 5 follows.
        Assert.StartsWith("5: ", Meldung(boxen.Single()))
    End Sub

    <Fact>
    Public Sub OhneDasFormularMeldetDerErrorHandlerUndAccessEndet()
        Dim boxen As List(Of Form) = Nothing
        Dim zeilen = AccessAufrufen("Form Anderes" & vbLf & "CommandButton Befehl1" & vbLf, boxen)
        Assert.Equal("Error Handler", boxen.Single().Text)
        ' ErrorHandler formats its box as "number: description".
        Assert.Matches("^\d+: \S", Meldung(boxen.Single()))
        Assert.DoesNotContain("Caption", zeilen)
        Assert.Contains("Access: beendet, acQuitSaveNone", zeilen)
    End Sub

End Class
