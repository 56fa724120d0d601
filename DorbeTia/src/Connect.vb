' Connects to Access as a COM add-in and lets Access code drive a form. OnConnection stores the
' Access application and publishes this instance through the add-in object, so Access code can
' call Info and ControlsAnbinden. ControlsAnbinden must run before any events: it keeps a button,
' a combo box and their form in WithEvents fields, turns their events on and fills the combo list.
' Clicking the button opens Form1, where the list entries can be edited, one per line. Dispose
' releases every COM reference the class holds.
Imports System.Runtime.InteropServices
Imports System.Windows.Forms
Imports Extensibility
Imports Office = Microsoft.Office.Core
Imports AC = Microsoft.Office.Interop.Access

<GuidAttribute("3616F809-1B06-47D3-9E8B-6AF9F87AE294"), ProgIdAttribute("DorbeTia.Connect")> _
Public Class Connect
    
    Implements Extensibility.IDTExtensibility2
    Private AccessApp As AC.Application
    
    Private addInInstance As Office.COMAddIn
    
    Private WithEvents _button1 As AC.CommandButton
    
    Private WithEvents _combo1 As AC.ComboBox
    
    Private WithEvents _form As AC.Form
    
    Private applicationObject As Object
    
    Public Sub OnBeginShutdown(ByRef custom As System.Array) Implements Extensibility.IDTExtensibility2.OnBeginShutdown
        
    End Sub
    
    Public Sub OnAddInsUpdate(ByRef custom As System.Array) Implements Extensibility.IDTExtensibility2.OnAddInsUpdate
        
    End Sub
    
    Public Sub OnStartupComplete(ByRef custom As System.Array) Implements Extensibility.IDTExtensibility2.OnStartupComplete
        
    End Sub
    
    Public Sub OnDisconnection(ByVal RemoveMode As Extensibility.ext_DisconnectMode, ByRef custom As System.Array) Implements Extensibility.IDTExtensibility2.OnDisconnection
        
    End Sub
    
    Public Sub OnConnection(ByVal application As Object, ByVal connectMode As Extensibility.ext_ConnectMode, ByVal addInInst As Object, ByRef custom As System.Array) Implements Extensibility.IDTExtensibility2.OnConnection
        AccessApp = CType(application,AC.Application)
        addInInstance = CType(addInInst,Office.COMAddIn)
        ' Assigning Me makes this instance reachable from Access through the add-in's Object
        ' property.
        addInInstance.Object = Me
    End Sub
    
    Public Sub Info()
        MessageBox.Show("Hallo VB-User!")
    End Sub
    
    Public Sub ControlsAnbinden(ByVal btn As AC.CommandButton, ByVal cb As AC.ComboBox, ByVal frm As AC.Form)
        _button1 = btn
        _form = frm
        _combo1 = cb
        _button1.Caption = "Hier geht die Post ab ..."
        ' Access raises Click to the WithEvents handler only while this property is set to "[Event
        ' Procedure]". The same holds for OnClose on the form.
        _button1.OnClick = "[Event Procedure]"
        _form.OnClose = "[Event Procedure]"
        ' Sets the value-list row source type, which AddItem needs so it can append entries to
        ' RowSource.
        _combo1.RowSourceType = "Wertliste"
        _combo1.AddItem("Zeile 1")
        _combo1.AddItem("Zeile 2")
        _combo1.AddItem("Zeile 3")
        _combo1.AddItem("Zeile 4")
        _combo1.AddItem("Zeile 5")
        _combo1.AddItem("Zeile 6")
        _form.Befehl0.Caption = "Klick mich ..."
    End Sub
    
    Private Sub _button1_click() Handles _button1.Click
        MessageBox.Show("Button_Click")
        Dim MyText As New Form1
        ' Row source entries are separated by ";". "Zeile 1;Zeile 2" shows as two lines in the
        ' text box.
        MyText.TextBox1.Text = _combo1.RowSource.Replace(";", vbCrLf)
        MyText.ShowDialog()
        _combo1.RowSource = ""
        ' The edited text is read before Dispose frees the dialog's controls. Line breaks become
        ' ";" again.
        Dim NewText As String = MyText.TextBox1.Text.Replace(vbCrLf, ";")
        MyText.Dispose()
        _combo1.RowSource = NewText
    End Sub
    
    Private Sub _form_Close() Handles _form.Close
        MessageBox.Show("Und jetzt ist das Formular zu ....")
    End Sub
    
    Protected Sub Dispose()
        GC.Collect()
        ' This expects OnConnection and ControlsAnbinden to have run, so every field holds a COM
        ' object.
        Marshal.ReleaseComObject(AccessApp)
        AccessApp = Nothing
        Marshal.ReleaseComObject(_button1)
        _button1 = Nothing
        Marshal.ReleaseComObject(_combo1)
        _combo1 = Nothing
        Marshal.ReleaseComObject(_form)
        _form = Nothing
        Marshal.ReleaseComObject(addInInstance)
        addInInstance = Nothing
    End Sub
End Class
