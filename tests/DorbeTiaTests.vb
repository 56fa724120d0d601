''' <summary>Connect, joined as the example does it in Access's place.</summary>
Public Class DorbeTiaTests
    Private ReadOnly _access As New AC.Application
    Private ReadOnly _addIn As New Microsoft.Office.Core.COMAddIn
    Private ReadOnly _connect As New DorbeTia.Connect
    Private ReadOnly _frm As AC.Form
    Private ReadOnly _knopf As AC.CommandButton
    Private ReadOnly _kombi As AC.ComboBox

    Public Sub New()
        ' The add-in is connected before the database opens, in the same order as Program.Main.
        _connect.OnConnection(_access, Extensibility.ext_ConnectMode.ext_cm_Startup, _addIn, New Object() {})
        _access.OpenCurrentDatabase(IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Beispiel.mdb"))
        _access.DoCmd.OpenForm("Formular1")
        _frm = _access.Forms("Formular1")
        _knopf = _frm.Controls("Befehl1")
        _kombi = _frm.Controls("Kombinationsfeld2")
    End Sub

    <Fact>
    Public Sub OnConnectionReichtDasAddInUeberObjectWeiter()
        Assert.Same(_connect, _addIn.Object)
    End Sub

    <Fact>
    Public Sub InfoGruesst()
        Dim boxen = Modale(Sub() _addIn.Object.Info())
        Assert.Equal("Hallo VB-User!", Meldung(boxen.Single()))
    End Sub

    <Fact>
    Public Sub ControlsAnbindenRichtetDieSteuerelementeEin()
        _addIn.Object.ControlsAnbinden(_knopf, _kombi, _frm)
        Assert.Equal("Hier geht die Post ab ...", _knopf.Caption)
        Assert.Equal("[Event Procedure]", _knopf.OnClick)
        Assert.Equal("[Event Procedure]", _frm.OnClose)
        Assert.Equal("Wertliste", _kombi.RowSourceType)
        Assert.Equal("Zeile 1;Zeile 2;Zeile 3;Zeile 4;Zeile 5;Zeile 6", _kombi.RowSource)
        ' Befehl0 is not among the three arguments, yet ControlsAnbinden still sets its caption.
        Assert.Equal("Klick mich ...", _frm.Controls("Befehl0").Caption)
    End Sub

    <Fact>
    Public Sub KlickZeigtDieZeilenUndUebernimmtDieBearbeiteten()
        _addIn.Object.ControlsAnbinden(_knopf, _kombi, _frm)
        Dim gezeigt As String = Nothing
        ' The first box shown is a message box, which gets closed. The edit dialog is handed to
        ' the lambda, which reads the rows, replaces them and presses Button1 to close it.
        Dim boxen = Modale(AddressOf _knopf.UserClick,
                           Sub(dialog)
                               gezeigt = dialog.Controls("TextBox1").Text
                               ' The trailing line break leaves an empty last line, so the rows
                               ' become "Eins;Zwei;" with a final separator.
                               dialog.Controls("TextBox1").Text = "Eins" & vbCrLf & "Zwei" & vbCrLf
                               CType(dialog.Controls("Button1"), Button).PerformClick()
                           End Sub)
        Assert.Equal("Button_Click", Meldung(boxen(0)))
        Assert.Equal("Kombinationsfeldeinträge", boxen(1).Text)
        Assert.Equal(String.Join(vbCrLf, Enumerable.Range(1, 6).Select(Function(i) "Zeile " & i)), gezeigt)
        Assert.Equal("Eins;Zwei;", _kombi.RowSource)
    End Sub

    <Fact>
    Public Sub SchliessenDesFormularsMeldetSich()
        _addIn.Object.ControlsAnbinden(_knopf, _kombi, _frm)
        ' The Close event fires only because ControlsAnbinden set OnClose to "[Event Procedure]".
        Dim boxen = Modale(Sub() _access.DoCmd.Close(AC.AcObjectType.acForm, "Formular1"))
        Assert.Equal("Und jetzt ist das Formular zu ....", Meldung(boxen.Single()))
    End Sub

End Class
