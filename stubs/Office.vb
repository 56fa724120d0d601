' Stand-in for Office's COM add-in entry (Microsoft.Office.Core.COMAddIn) and for the add-in
' interface that Office hosts call (Extensibility): only the members that the project calls.

Namespace Microsoft.Office.Core
    Public Class COMAddIn
        ''' <summary>What Access code reaches through COMAddIns(...).Object.</summary>
        Public Property [Object] As Object
    End Class
End Namespace

Namespace Extensibility
    Public Enum ext_ConnectMode
        ext_cm_Startup = 1
    End Enum

    Public Enum ext_DisconnectMode
        ext_dm_HostShutdown = 0
    End Enum

    Public Interface IDTExtensibility2
        Sub OnConnection(application As Object, connectMode As ext_ConnectMode, addInInst As Object, ByRef custom As Array)
        Sub OnDisconnection(removeMode As ext_DisconnectMode, ByRef custom As Array)
        Sub OnAddInsUpdate(ByRef custom As Array)
        Sub OnStartupComplete(ByRef custom As Array)
        Sub OnBeginShutdown(ByRef custom As Array)
    End Interface
End Namespace
