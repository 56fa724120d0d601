''' <summary>
''' Drives Microsoft Access through COM interop. Button1 starts Access, opens Test.mdb from the
''' startup folder and closes every open form without saving. It then opens the form "Bericht
''' aufrufen" and changes its caption and the caption of its "Befehl1" control. COM references are
''' released innermost first. On success Access is left running for the user, while any error is
''' shown and routed to a cleanup that quits Access.
''' </summary>
Public Class Form1

  Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
    ' Errors jump to ErrorHandler, which shows them and resumes at CleanUp, so a failed run quits
    ' the Access instance started here.
    On Error GoTo ErrorHandler
    Dim objAccess As Microsoft.Office.Interop.Access.Application
    Dim objForm As Microsoft.Office.Interop.Access.Form
    Dim objControls As Microsoft.Office.Interop.Access.Controls
    Dim objControl As Microsoft.Office.Interop.Access.Control

    Dim sPfad As String

    objAccess = New Microsoft.Office.Interop.Access.Application()

    If objAccess.Visible = False Then objAccess.Visible = True

    sPfad = System.Windows.Forms.Application.StartupPath & "\Test.mdb"

    ' If Test.mdb is not beside the executable this call fails, and the error path quits Access.
    objAccess.OpenCurrentDatabase(sPfad)

    ' Closed from the last form back, as each close takes the form out of Forms.
    For i As Integer = objAccess.Forms.Count - 1 To 0 Step -1
      objForm = objAccess.Forms(i)
      objAccess.DoCmd.Close(Microsoft.Office.Interop.Access.AcObjectType.acForm, objForm.Name, Microsoft.Office.Interop.Access.AcCloseSave.acSaveNo)
    Next

    ' After the loop objForm still holds the last form closed, or Nothing when no form was
    ' open, so only that reference is released here.
    If Not objForm Is Nothing Then System.Runtime.InteropServices.Marshal.ReleaseComObject(objForm)

    objForm = Nothing
    objAccess.DoCmd.SelectObject(Microsoft.Office.Interop.Access.AcObjectType.acForm, "Bericht aufrufen", True)
    objAccess.DoCmd.OpenForm("Bericht aufrufen")

    ' Forms holds only open forms, so this lookup depends on the OpenForm call above.
    objForm = objAccess.Forms("Bericht aufrufen")

    objForm.Caption = "Access-Automation mit Visual Basic 2010"

    objControls = objForm.Controls
    objControl = objControls("Befehl1")
    objControl.Caption = "Report aufrufen"

    System.Runtime.InteropServices.Marshal.ReleaseComObject(objControl)
    objControl = Nothing

    objForm.SetFocus()
    System.Runtime.InteropServices.Marshal.ReleaseComObject(objControls)
    objControls = Nothing
    System.Runtime.InteropServices.Marshal.ReleaseComObject(objForm)
    objForm = Nothing
    ' With UserControl True, Access stays open after the last reference below is released.
    If objAccess.UserControl = False Then objAccess.UserControl = True
    System.Runtime.InteropServices.Marshal.ReleaseComObject(objAccess)

    objAccess = Nothing

    Exit Sub

CleanUp:
    On Error Resume Next
    ' ReleaseComObject throws on Nothing; Resume Next skips that, so variables still unset or
    ' already cleared cause no stop here.
    System.Runtime.InteropServices.Marshal.ReleaseComObject(objControl)
    objControl = Nothing
    System.Runtime.InteropServices.Marshal.ReleaseComObject(objControls)
    objControls = Nothing
    System.Runtime.InteropServices.Marshal.ReleaseComObject(objForm)
    objForm = Nothing

    objAccess.Quit(Microsoft.Office.Interop.Access.AcQuitOption.acQuitSaveNone)
    System.Runtime.InteropServices.Marshal.ReleaseComObject(objAccess)

    objAccess = Nothing
    Exit Sub

ErrorHandler:
    MsgBox(Err.Number & ": " & Err.Description, MsgBoxStyle.MsgBoxSetForeground, "Error Handler")
    Resume CleanUp

  End Sub

  Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
    Close()
  End Sub

End Class
