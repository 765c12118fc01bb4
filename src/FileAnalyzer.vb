' When the form loads, it fills a tree with one root node per top-level feature of the active
' SolidWorks document. Each root gets child nodes naming the configurations in which that feature
' is not suppressed, and roots that end up with no children are coloured red. Double-clicking the
' tree walks the document's features again and selects in the model the feature whose root node is
' selected. Both handlers reach the document through the swApp field, so it must be assigned
' before the form is shown.
Imports System.Windows.Forms
Imports SolidWorks.Interop.sldworks
Imports SolidWorks.Interop.swconst
Imports SolidWorks.Interop.swcommands


Partial Public Class FileAnalyzer

    ''' <summary>
    ''' Assigned by the caller before ShowDialog; both handlers dereference it without a null check.
    ''' </summary>
    Public swApp As SldWorks
    Private Sub FileAnalyzer_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim mDoc As ModelDoc2
        Dim mFeatMgr As FeatureManager
        Dim vFeats As Object()
        Dim swOwnerFeat As Feature
        Dim vConfigs() As String
        Dim swConfig As SolidWorks.Interop.sldworks.Configuration
        Dim bIsSupp As Boolean = False
        Dim bIsSuppArr() As Boolean


        ' These calls pair with EndUpdate and ResumeLayout at the end, so the tree redraws once
        ' after every node is added.
        tvFeatures.SuspendLayout()
        tvFeatures.BeginUpdate()
        tvFeatures.Nodes.Clear()
        mDoc = swApp.ActiveDoc

        mDoc.ClearSelection2(True)

        mFeatMgr = mDoc.FeatureManager
        vConfigs = mDoc.GetConfigurationNames()
        vFeats = mFeatMgr.GetFeatures(True)

        swConfig = mDoc.ConfigurationManager.ActiveConfiguration

        Dim treeNodeNew As TreeNode
        For Each vFeature As Feature In vFeats
            swOwnerFeat = vFeature.GetOwnerFeature()
            ' Only features without an owner become root nodes, so owned sub-features never appear
            ' in the tree.
            If swOwnerFeat Is Nothing Then
                treeNodeNew = New TreeNode(vFeature.Name)
                ' The node key is the feature name, which is what the double-click handler passes
                ' to Nodes.Find.
                treeNodeNew.Name = vFeature.Name
                If (mDoc.GetType() = SolidWorks.Interop.swconst.swDocumentTypes_e.swDocPART) Then

                    ' For parts, one call returns one flag per configuration, and the loop below
                    ' pairs flag i with vConfigs(i).
                    bIsSuppArr = vFeature.IsSuppressed2(SolidWorks.Interop.swconst.swInConfigurationOpts_e.swAllConfiguration, vConfigs)

                    For i As Integer = 0 To bIsSuppArr.Length - 1
                        If Not bIsSuppArr(i) Then
                            treeNodeNew.Nodes.Add(vConfigs(i))
                        End If
                    Next

                Else
                    ' Otherwise each configuration is fetched by name and asked for the
                    ' suppression state of a component with the feature's name.
                    For Each vConfig As String In vConfigs
                        swConfig = mDoc.GetConfigurationByName(vConfig)

                        ' A configuration is listed only when the returned state is not suppressed.
                        bIsSupp = (swConfig.GetComponentSuppressionState(vFeature.Name) = SolidWorks.Interop.swconst.swComponentSuppressionState_e.swComponentSuppressed)
                        If Not bIsSupp Then
                            treeNodeNew.Nodes.Add(vConfig)
                        End If
                    Next
                End If
                tvFeatures.Nodes.Add(treeNodeNew)
            End If
        Next
        For Each tnParent As TreeNode In tvFeatures.Nodes
            ' A count of zero means no configuration was added, that is, the feature is suppressed
            ' in all of them.
            If (tnParent.GetNodeCount(True) = 0) Then
                tnParent.ForeColor = Color.Red
            End If
        Next
        tvFeatures.EndUpdate()
        tvFeatures.ResumeLayout()
    End Sub


    Private Sub tvFeatures_MouseDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles tvFeatures.MouseDoubleClick
        Dim mDoc As SolidWorks.Interop.sldworks.ModelDoc2
        Dim mFeatMgr As FeatureManager

        mDoc = swApp.ActiveDoc
        ' To turn off bullseye of all features, select none
        mDoc.ClearSelection2(True)

        mFeatMgr = mDoc.FeatureManager
        Dim vFeats As Object() = mFeatMgr.GetFeatures(True)

        Dim findNode() As TreeNode
        For Each vFeature As Feature In vFeats
            ' The search is not recursive, so only root (feature) nodes can match; selecting a
            ' configuration child node selects nothing in the model.
            findNode = tvFeatures.Nodes.Find(vFeature.Name, False)

            If findNode.Length > 0 Then

                If (findNode(0) IsNot Nothing) Then
                    ' if node is selected, set bullseye
                    If (findNode(0).IsSelected) Then
                        ' The selection was cleared first, so afterwards only the matching feature
                        ' is selected.
                        vFeature.Select2(True, 0)
                    End If
                End If
            End If
        Next
    End Sub
End Class
