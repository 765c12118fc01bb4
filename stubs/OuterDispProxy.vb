' Stand-in for the macro plumbing that the CAD program's macro host hands in: the proxy that a
' macro inherits, its entry-point attribute and the add-in contract its constructor takes.
Namespace System.AddIn.Contract.Collections
    Public Interface IRemoteArgumentArrayContract
    End Interface
End Namespace

Namespace Microsoft.VisualStudio.Tools.Applications.Contract
    <AttributeUsage(AttributeTargets.Class)>
    Public Class EntryPointAttribute
        Inherits Attribute

        Public Sub New(ByVal id As Integer)
        End Sub
    End Class
End Namespace

Namespace SolidWorks
    Public MustInherit Class OuterDispProxy
        Private hostApp As SldWorks

        Protected Enum RunMacroResult
            NeedHostProcess
        End Enum

        Public Sub New(ByVal initArgs As IRemoteArgumentArrayContract)
        End Sub

        Protected MustOverride ReadOnly Property PrimaryCookie As String

        Protected Overridable Sub OnStartup()
        End Sub

        Protected Overridable Sub FinishInitialization()
        End Sub

        Protected Overridable Sub OnShutdown()
        End Sub

        ' The application the host handed over; none means the add-in was started from outside.
        Protected ReadOnly Property SolidWorksApplication As SldWorks
            Get
                If hostApp Is Nothing Then Throw New InvalidOperationException("No host application.")
                Return hostApp
            End Get
        End Property

        Protected Function RunMacro() As RunMacroResult
            Return RunMacroResult.NeedHostProcess
        End Function

        Protected Sub SwMacroSetup()
        End Sub

        Protected Sub SwMacroCleanup()
        End Sub

        ' What the host does: hands the application over, then starts and shuts down the macro.
        Public Sub RunInHost(ByVal app As SldWorks)
            hostApp = app
            OnStartup()
            FinishInitialization()
            OnShutdown()
        End Sub
    End Class
End Namespace
