' Stand-in for the add-in framework's COM add-in module (AddinExpress.MSO): the members that daltato's
' AddinModule calls or sets. The host connects it to the Excel stand-in with ConnectToHost.

''' <summary>A component that adds itself to the container given, as the designer expects.</summary>
Public MustInherit Class ContainedComponent
    Inherits Component

    Protected Sub New(ByVal container As IContainer)
        container.Add(Me)
    End Sub
End Class

Public Enum ADXOfficeHostApp
    Excel = 1
End Enum

Public Class ADXAddinModule
    Inherits Component

    Private Shared _current As ADXAddinModule

    Public Event AddinInitialize(ByVal sender As Object, ByVal e As EventArgs)

    Public Property HostApplication As Object
    Public Property AddinName As String
    Public Property Description As String
    Public Property RegisterForAllUsers As Boolean
    Public Property SupportedApps As ADXOfficeHostApp

    Public Shared ReadOnly Property CurrentInstance As ADXAddinModule
        Get
            Return _current
        End Get
    End Property

    ''' <summary>What the host does when it loads the add-in: hands it the Application and raises AddinInitialize.</summary>
    Public Sub ConnectToHost(ByVal application As Object)
        HostApplication = application
        _current = Me
        RaiseEvent AddinInitialize(Me, EventArgs.Empty)
    End Sub

    Public Overridable Function GetContainer() As IContainer
        Return Nothing
    End Function

    ''' <summary>Nothing was installed into an Office UI here, so there is nothing to remove.</summary>
    Public Overridable Sub UninstallControls()
    End Sub

    ' No COM registration here: the host creates the module itself.
    Public Shared Sub ADXRegister(ByVal t As Type)
    End Sub

    Public Shared Sub ADXUnregister(ByVal t As Type)
    End Sub

    ''' <summary>This install is not network-deployed (no MSI from a web location).</summary>
    Public Function IsMSINetworkDeployed() As Boolean
        Return False
    End Function

    Public Function IsMSIUpdatable() As Boolean
        Return IsMSINetworkDeployed()
    End Function

    ''' <summary>The location of a newer installer; none, since there is no deployment location to ask.</summary>
    Public Function CheckForMSIUpdates() As String
        Return String.Empty
    End Function

    ''' <summary>Starts a process from a command line whose first item may be quoted.</summary>
    Public Sub CreateProcess(ByVal commandLine As String)
        Dim file As String = commandLine.Trim()
        Dim rest As String = ""
        Dim cut As Integer = If(file.StartsWith(""""), file.IndexOf(""""c, 1), file.IndexOf(" "c))
        If cut > 0 Then
            rest = file.Substring(cut + 1).Trim()
            file = file.Substring(0, cut)
        End If
        Process.Start(file.Trim(""""c), rest)
    End Sub
End Class

''' <summary>Excel application events component; the add-in handles none of its events.</summary>
Public Class ADXExcelAppEvents
    Inherits ContainedComponent

    Public Sub New(ByVal container As IContainer)
        MyBase.New(container)
    End Sub
End Class
