' Stand-in for Microsoft Access's object model (Microsoft.Office.Interop.Access), which needs
' Access and COM: only the members that the project calls. What Access would show is written as
' one line on standard output. The database file is plain text: a line "Form <name>" starts a
' form, "CommandButton <name>" and "ComboBox <name>" add a control to the form above.

Namespace Microsoft.Office.Interop.Access

    Public Enum AcObjectType
        acForm = 2
    End Enum

    Public Enum AcCloseSave
        acSaveNo = 2
    End Enum

    Public Enum AcQuitOption
        acQuitSaveNone = 2
    End Enum

    Friend Module Anzeige
        Friend Sub Zeige(text As String)
            Console.WriteLine("Access: " & text)
        End Sub

        ' The item of that name, case aside as in Access (Option Compare Text); Nothing if none.
        Friend Function NachName(Of T)(liste As List(Of T), name As Object) As T
            Return liste.Find(Function(x) CObj(x).Name = CStr(name))
        End Function

        ' The item of that name; where there is none, Access's error nummer with text.
        Friend Function Gefunden(Of T As Class)(liste As List(Of T), name As Object, nummer As Integer, text As String) As T
            Gefunden = NachName(liste, name)
            If Gefunden Is Nothing Then Throw Fehler(nummer, text)
        End Function

        ' Access's own errors reach Visual Basic with their number in Err.Number.
        Friend Function Fehler(nummer As Integer, text As String) As COMException
            Return New COMException(text, &H800A0000 Or nummer)
        End Function
    End Module

    Public Class Application
        Private _visible, _userControl As Boolean
        Private ReadOnly _datenbank As New List(Of FormClass)

        Public ReadOnly Property Forms As New Forms
        Public ReadOnly Property DoCmd As DoCmd

        Public Sub New()
            DoCmd = New DoCmd(Me)
        End Sub

        Public Property Visible As Boolean
            Get
                Return _visible
            End Get
            Set(value As Boolean)
                _visible = value
                Zeige("Visible = " & value)
            End Set
        End Property

        ''' <summary>True hands Access to the user, who then closes it.</summary>
        Public Property UserControl As Boolean
            Get
                Return _userControl
            End Get
            Set(value As Boolean)
                _userControl = value
                Zeige("UserControl = " & value)
            End Set
        End Property

        Public Sub OpenCurrentDatabase(filepath As String)
            If Not IO.File.Exists(filepath) Then Throw Fehler(7866, "Die Datenbank " & filepath & " fehlt.")
            _datenbank.Clear()
            For Each zeile In IO.File.ReadAllLines(filepath)
                Dim teile = zeile.Trim().Split(New Char() {" "c}, 2)
                Select Case teile(0)
                    Case "Form" : _datenbank.Add(New FormClass(teile(1)))
                    Case "CommandButton" : _datenbank.Last().Controls.Liste.Add(New CommandButton With {.Name = teile(1)})
                    Case "ComboBox" : _datenbank.Last().Controls.Liste.Add(New ComboBox With {.Name = teile(1)})
                End Select
            Next
            Zeige("Datenbank geöffnet: " & filepath)
        End Sub

        Public Sub Quit(Optional [option] As AcQuitOption = 0)
            Zeige("beendet, " & [option].ToString())
        End Sub

        Friend Function Formular(name As String, nummer As Integer) As FormClass
            Return Gefunden(_datenbank, name, nummer, "Das Formular '" & name & "' gibt es in der Datenbank nicht.")
        End Function
    End Class

    Public Class DoCmd
        Private ReadOnly _app As Application

        Friend Sub New(app As Application)
            _app = app
        End Sub

        Public Sub SelectObject(objectType As AcObjectType, objectName As String, inDatabaseWindow As Boolean)
            _app.Formular(objectName, 2544)
        End Sub

        Public Sub OpenForm(formName As String)
            _app.Forms.Liste.Add(_app.Formular(formName, 2102))
            Zeige("Formular '" & formName & "' geöffnet")
        End Sub

        ''' <summary>Closes an open form, which raises its Close event; another name does nothing.</summary>
        Public Sub Close(objectType As AcObjectType, objectName As String, Optional save As AcCloseSave = 0)
            Dim frm = NachName(_app.Forms.Liste, objectName)
            If frm Is Nothing Then Return
            _app.Forms.Liste.Remove(frm)
            Zeige("Formular '" & objectName & "' geschlossen")
            DirectCast(frm, FormClass).Geschlossen()
        End Sub
    End Class

    ''' <summary>The open forms.</summary>
    Public Class Forms
        Friend ReadOnly Liste As New List(Of Form)

        Public ReadOnly Property Count As Integer
            Get
                Return Liste.Count
            End Get
        End Property

        ''' <summary>The open form of that name, or at that position from 0.</summary>
        Default Public ReadOnly Property Item(index As Object) As Form
            Get
                If TypeOf index Is Integer Then Return Liste(index)
                Return Gefunden(Liste, index, 2450, "Das Formular '" & CStr(index) & "' ist nicht geöffnet.")
            End Get
        End Property
    End Class

    <InterfaceType(ComInterfaceType.InterfaceIsIDispatch)>
    Public Interface Form
        ReadOnly Property Name As String
        Property Caption As String
        Property OnClose As String
        ReadOnly Property Controls As Controls
        Sub SetFocus()
        Event Close()
    End Interface

    ''' <summary>A form; an unknown member, such as frm.Befehl0, is its control of that name.</summary>
    Public Class FormClass
        Inherits DynamicObject
        Implements Form

        Private _caption As String = ""

        Public Event Close() Implements Form.Close

        Friend Sub New(name As String)
            Me.Name = name
        End Sub

        Public ReadOnly Property Name As String Implements Form.Name
        Public Property OnClose As String = "" Implements Form.OnClose
        Public ReadOnly Property Controls As New Controls Implements Form.Controls

        Public Property Caption As String Implements Form.Caption
            Get
                Return _caption
            End Get
            Set(value As String)
                _caption = value
                Zeige("Formular '" & Name & "', Caption = " & value)
            End Set
        End Property

        ' Focus has nothing to show in the stand-in.
        Public Sub SetFocus() Implements Form.SetFocus
        End Sub

        Friend Sub Geschlossen()
            If OnClose = "[Event Procedure]" Then RaiseEvent Close()
        End Sub

        Public Overrides Function TryGetMember(binder As GetMemberBinder, ByRef result As Object) As Boolean
            result = Controls(binder.Name)
            Return True
        End Function
    End Class

    Public Class Controls
        Friend ReadOnly Liste As New List(Of Control)

        Default Public ReadOnly Property Item(index As Object) As Control
            Get
                Return Gefunden(Liste, index, 2465, "Das Steuerelement '" & CStr(index) & "' gibt es nicht.")
            End Get
        End Property
    End Class

    Public Class Control
        Private _caption As String = ""

        Public Property Name As String

        Public Property Caption As String
            Get
                Return _caption
            End Get
            Set(value As String)
                _caption = value
                Zeige("Steuerelement '" & Name & "', Caption = " & value)
            End Set
        End Property
    End Class

    Public Class CommandButton
        Inherits Control

        Public Property OnClick As String = ""

        Public Event Click()

        ''' <summary>Plays the user's click on the button.</summary>
        Public Sub UserClick()
            If OnClick = "[Event Procedure]" Then RaiseEvent Click()
        End Sub
    End Class

    Public Class ComboBox
        Inherits Control

        Public Property RowSourceType As String = ""
        Public Property RowSource As String = ""

        Public Sub AddItem(item As String)
            RowSource = If(RowSource = "", item, RowSource & ";" & item)
        End Sub
    End Class

End Namespace
