' Does Access's part for the add-in, on the stand-in for Access: connects the add-in, then calls
' it through COMAddIn.Object as an Access form's code would.
Module Program

    <STAThread>
    Sub Main()
        Dim accessApp As New Application
        Dim addIn As New Microsoft.Office.Core.COMAddIn
        Dim custom As Array = New Object() {}
        Dim addInConnect As New DorbeTia.Connect
        addInConnect.OnConnection(accessApp, Extensibility.ext_ConnectMode.ext_cm_Startup, addIn, custom)

        addIn.Object.Info()
        accessApp.OpenCurrentDatabase(IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Beispiel.mdb"))
        accessApp.DoCmd.OpenForm("Formular1")
        Dim frm As Form = accessApp.Forms("Formular1")
        Dim knopf As CommandButton = frm.Controls("Befehl1")
        Dim kombi As ComboBox = frm.Controls("Kombinationsfeld2")
        addIn.Object.ControlsAnbinden(knopf, kombi, frm)
        Console.WriteLine("Befehl1: " & knopf.Caption)
        Console.WriteLine("Zeilen: " & kombi.RowSource)
        knopf.UserClick()
        Console.WriteLine("Zeilen: " & kombi.RowSource)
        accessApp.DoCmd.Close(AcObjectType.acForm, "Formular1")
    End Sub

End Module
