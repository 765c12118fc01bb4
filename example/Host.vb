' The host's part: opens the model file named on the command line (none: no active document) in
' the stand-in application and starts the macro in it.
Module Host
    <STAThread>
    Sub Main(ByVal args As String())
        Dim app As New SldWorks()
        If args.Length > 0 Then app.OpenDoc(args(0))
        Dim macro As New SolidWorksMacro(Nothing)
        macro.RunInHost(app)
    End Sub
End Module
