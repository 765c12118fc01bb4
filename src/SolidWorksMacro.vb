' Serves as the entry class of a SolidWorks macro project. When Startup fires, it obtains the
' SolidWorks application object in one of two ways. If reading SolidWorksApplication works, the
' hosted macro path is used. Otherwise it walks up the parent processes to find sldworks and
' fetches that instance from the COM Running Object Table. main then requires an open document
' that is not a drawing, and shows FileAnalyzer modally with swApp passed in.
Imports SolidWorks.Interop.sldworks
Imports SolidWorks.Interop.swconst
Imports SolidWorks.Interop.swcommands
Imports System.Runtime.InteropServices
Imports System.Runtime.InteropServices.ComTypes
Imports System.Diagnostics
Imports System.Linq
Imports System.Management

<Microsoft.VisualStudio.Tools.Applications.Contract.EntryPointAttribute(0)> _
Public NotInheritable Class SolidWorksMacro
    Inherits SolidWorks.OuterDispProxy

    Public swApp As SldWorks

    Public Event Startup As System.EventHandler
    Public Event Shutdown As System.EventHandler

    <System.Diagnostics.DebuggerNonUserCode(), System.ComponentModel.EditorBrowsable(System.ComponentModel.EditorBrowsableState.Never)> _
    Public Sub New(ByVal initArgs As System.AddIn.Contract.Collections.IRemoteArgumentArrayContract)
        MyBase.New(initArgs)
    End Sub

    <System.Diagnostics.DebuggerNonUserCode(), System.ComponentModel.EditorBrowsable(System.ComponentModel.EditorBrowsableState.Never)> _
    Protected Overrides ReadOnly Property PrimaryCookie() As String
        Get
            Return "SolidWorksAddinApplication"
        End Get
    End Property

    <System.Diagnostics.DebuggerNonUserCode(), System.ComponentModel.EditorBrowsable(System.ComponentModel.EditorBrowsableState.Never)> _
    Protected Overrides Sub OnStartup()
        MyBase.OnStartup()
    End Sub

    <System.Diagnostics.DebuggerNonUserCode(), System.ComponentModel.EditorBrowsable(System.ComponentModel.EditorBrowsableState.Never)> _
    Protected Overrides Sub FinishInitialization()
        MyBase.FinishInitialization()
        ' Startup is raised only after the base initialization finishes, so the handler runs
        ' against a fully set-up proxy.
        RaiseEvent Startup(Me, System.EventArgs.Empty)
    End Sub

    <System.Diagnostics.DebuggerNonUserCode(), System.ComponentModel.EditorBrowsable(System.ComponentModel.EditorBrowsableState.Never)> _
    Protected Overrides Sub OnShutdown()
        ' Shutdown is raised before the base teardown, while the proxy is still usable.
        RaiseEvent Shutdown(Me, System.EventArgs.Empty)
        MyBase.OnShutdown()
    End Sub

    Sub main()
        ' is there an active doc?

        If (swApp.ActiveDoc Is Nothing) Then
            ' This guard runs first, because the drawing check below casts ActiveDoc and would
            ' fail on Nothing.
            MessageBox.Show("You must have a part or assembly open to analyze!", "ActiveDoc is NULL...", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
            Exit Sub
        End If

        ' is it a drawing?
        If (CType(swApp.ActiveDoc, ModelDoc2).GetType() = SolidWorks.Interop.swconst.swDocumentTypes_e.swDocDRAWING) Then
            MessageBox.Show("This macro can only be ran on parts and assemblies!", "Drawings Not Allowed...", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
            Exit Sub
        End If

        ' swApp has to be assigned before ShowDialog, because the form's Load handler reads the
        ' active document through it.
        Dim frmMain As New FileAnalyzer
        frmMain.swApp = swApp
        frmMain.ShowDialog()
    End Sub

    Private Sub SolidWorksMacro_Startup(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Startup
        ' This flag becomes True only when reading SolidWorksApplication throws, and that choice
        ' sends control to the process-lookup branch.
        Dim isNotDebug = False
        Try
            ' If the Addin is being run as a macro, this will work
            swApp = SolidWorksApplication
        Catch ex As Exception
            isNotDebug = True
        End Try

        If isNotDebug = False Then
            ' The setup, main and cleanup sequence runs only when RunMacro reports
            ' NeedHostProcess; for any other result this handler does nothing further.
            Dim result = RunMacro()
            If result = RunMacroResult.NeedHostProcess Then
                Try
                    ' Debugger will end-up here
                    ' SwMacroSetup will automatically connect to the version of SolidWorks specified in the current configuration
                    SwMacroSetup()
                Catch ex As System.Exception
                    ' A setup failure is only logged, and main still runs afterwards.
                    Debug.WriteLine(ex.ToString())
                End Try

                ' In the Debug configuration, the entry point method will automatically be called
                ' Just write code like you would for a SolidWorks macro
                main()

                Try
                    ' Remove this call if you prefer to leave the SolidWorksApplication instance running after
                    ' the Debug configuration Addin process ends
                    SwMacroCleanup()
                Catch ex As Exception
                    ' As with setup, a cleanup failure is only logged.
                    Debug.WriteLine(ex.ToString())
                End Try
            End If
        Else
            'Addin starts from VB
            'make sure you have SolidWorks installed and there's no other instance of SolidWorks running
            Try
                ' The walk climbs ancestors until one is named sldworks, compared
                ' case-insensitively. If none matches, proc ends as Nothing, and the exception
                ' raised at the moniker step is rethrown.
                Dim proc = GetParentProcess(Process.GetCurrentProcess)
                While Not proc Is Nothing
                    If String.Compare(proc.ProcessName, "sldworks", True) = 0 Then
                        Exit While
                    End If
                    proc = GetParentProcess(proc)
                End While

                Dim moniker As IMoniker = Nothing
                ' The item name is built from the found process id; for example, id 4120 gives
                ' "SolidWorks_PID_4120", the entry looked up in the Running Object Table.
                CreateItemMoniker(Nothing, "SolidWorks_PID_" + proc.Id.ToString(), moniker)
                Dim ct As IRunningObjectTable = Nothing
                GetRunningObjectTable(0, ct)
                Dim obj As Object = Nothing
                ' When no object comes back, obj stays Nothing and swApp keeps whatever value it
                ' had before.
                ct.GetObject(moniker, obj)

                If Not obj Is Nothing Then
                    swApp = obj
                End If

            Catch ex As Exception
                ' something wrong with SolidWorks installation
                Throw ex
            End Try
            main()
        End If
    End Sub

    Private Sub SolidWorksMacro_Shutdown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shutdown
        ' Handle Addin Shutdown
    End Sub

    ''' <summary>
    ''' Returns the parent process for a given child process
    ''' </summary>
    ''' <param name="childProc">child process</param>
    ''' <returns>parent process</returns>
    Private Function GetParentProcess(ByVal childProc As Process) As Process
        ' This WMI query selects the Win32_Process row whose ProcessID equals the child's id, in
        ' order to read its ParentProcessId.
        Dim query As New WqlObjectQuery("Select * from Win32_Process where ProcessID=" + childProc.Id.ToString())
        Using search As New ManagementObjectSearcher(query)
            If search Is Nothing Then
                Return Nothing
            End If
            Using results As ManagementObjectCollection = search.Get()
                For Each info As ManagementObject In results
                    Dim id As Integer = 0
                    ' The first row whose ParentProcessId parses as an integer decides the result.
                    If Integer.TryParse(info.GetPropertyValue("ParentProcessId").ToString(), id) Then
                        Return Process.GetProcessById(id)
                    End If
                Next
            End Using
        End Using
        ' Nothing is returned when no row matched or none parsed, and that ends the caller's
        ' ancestor walk.
        Return Nothing
    End Function

    ''' <summary>
    ''' The HRESULT returned here is ignored by the caller; success is judged only by whether the
    ''' moniker comes back filled.
    ''' </summary>
    <DllImport("ole32.dll", CharSet:=CharSet.Unicode)> _
    Private Shared Function CreateItemMoniker(lpszDelim As String, lpszItem As String, ByRef ppmk As IMoniker) As Integer
    End Function

    ''' <summary>
    ''' The reserved argument is passed as 0 by the caller, and the table is returned through pprot.
    ''' </summary>
    <DllImport("ole32.dll", CharSet:=CharSet.Unicode)> _
    Private Shared Function GetRunningObjectTable(reserved As UInteger, ByRef pprot As IRunningObjectTable) As Integer
    End Function
End Class
