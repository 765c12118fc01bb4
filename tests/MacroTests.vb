' Runs the macro as the host example does, on documents written in the model-file format, and
' closes each window it opens from a timer.
Public Class MacroTests
    Private Const Model As String = "{0}" & vbLf & "A,B,C" & vbLf &
        "F1||" & vbLf & "F2|F1|A" & vbLf & "F3||B" & vbLf & "F4||A,B,C"

    ' Returns the captions of the windows the macro opened; onWindow sees each before it closes.
    Private Shared Function RunMacro(ByVal docType As String, Optional ByVal onWindow As Action(Of Form) = Nothing) As List(Of String)
        Dim app As New SldWorks()
        ' Without a document type no file is opened, so the application has no active document.
        If docType IsNot Nothing Then
            Dim path = IO.Path.GetTempFileName()
            IO.File.WriteAllText(path, String.Format(Model, docType))
            app.OpenDoc(path)
        End If
        Dim captions As New List(Of String)
        ' Every 200 ms the tick records and closes each open form, so each window the macro shows
        ' is captured and the run can end.
        Dim closer As New Timer With {.Interval = 200}
        AddHandler closer.Tick,
            Sub()
                For Each window In Application.OpenForms.Cast(Of Form)().ToList()
                    captions.Add(window.Text)
                    onWindow?.Invoke(window)
                    window.Close()
                Next
            End Sub
        closer.Start()
        Try
            ' Passes no init arguments, as the host example does.
            Call New SolidWorksMacro(Nothing).RunInHost(app)
        Finally
            closer.Dispose()
        End Try
        Return captions
    End Function

    <Theory>
    <InlineData("part", "FileAnalyzer")>
    <InlineData(Nothing, "ActiveDoc is NULL...")>
    <InlineData("drawing", "Drawings Not Allowed...")>
    Public Sub RunningTheMacroOpensTheDialogOnlyForPartsAndAssemblies(ByVal docType As String, ByVal caption As String)
        Assert.Equal({caption}, RunMacro(docType))
    End Sub

    <Theory>
    <InlineData("part")>
    <InlineData("assembly")>
    Public Sub TheTreeListsTopLevelFeaturesUnderTheConfigurationsTheyAreActiveIn(ByVal docType As String)
        Dim nodes As New List(Of String)
        RunMacro(docType, Sub(window) nodes.AddRange(
            From node In FeatureTree(window).Nodes.Cast(Of TreeNode)()
            Select node.Text & ":" & String.Join(",", node.Nodes.Cast(Of TreeNode)().Select(Function(child) child.Text)) &
                If(node.ForeColor = Drawing.Color.Red, " red", "")))
        ' The expected entries come from the model: F2 is left out because it has an owner, F3
        ' lists only A and C, and F4 is suppressed everywhere so it has no children and shows red.
        Assert.Equal({"F1:A,B,C", "F3:A,C", "F4: red"}, nodes)
    End Sub

    <Fact>
    Public Sub DoubleClickLeavesTheSelectedFeatureAloneSelectedInTheModel()
        Dim output As New IO.StringWriter()
        Dim standardOutput = Console.Out
        Console.SetOut(output)
        Try
            RunMacro("part",
                Sub(window)
                    Dim tree = FeatureTree(window)
                    ' Node 1 is F3, by the tree order asserted above.
                    tree.SelectedNode = tree.Nodes(1)
                    ' Drops earlier output so only what the double-click writes is checked.
                    output.GetStringBuilder().Clear()
                    ' OnMouseDoubleClick is protected, so reflection raises it as a real left
                    ' double-click would.
                    GetType(Control).GetMethod("OnMouseDoubleClick", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).
                        Invoke(tree, {New MouseEventArgs(MouseButtons.Left, 2, 0, 0, 0)})
                End Sub)
        Finally
            Console.SetOut(standardOutput)
        End Try
        ' Split on both line endings, since WriteLine uses the platform's newline.
        Assert.Equal({"selection cleared", "selected: F3"}, output.ToString().Split({vbLf, vbCrLf}, StringSplitOptions.RemoveEmptyEntries))
    End Sub

    Private Shared Function FeatureTree(ByVal window As Form) As TreeView
        Return window.Controls.OfType(Of TreeView)().Single()
    End Function
End Class
