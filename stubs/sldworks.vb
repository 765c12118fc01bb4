' Stand-in for the CAD program's API. A document is read from a model file: line 1 the type
' (part, assembly or drawing), line 2 the configuration names, comma separated, then one line a
' feature: name|owner|configurations where it is suppressed. Selection changes go to standard
' output, standing in for the model view's highlight.
Namespace SolidWorks.Interop.sldworks

    Public Class SldWorks
        Public ReadOnly Property ActiveDoc As Object

        ' Opens a model file as the active document.
        Public Sub OpenDoc(ByVal path As String)
            _ActiveDoc = New ModelDoc2(IO.File.ReadAllLines(path))
        End Sub
    End Class

    Public Class ModelDoc2
        Private ReadOnly docType As swDocumentTypes_e
        Private ReadOnly configNames As String()
        Friend ReadOnly Features As New List(Of Feature)
        Public ReadOnly Property FeatureManager As New FeatureManager(Me)
        Public ReadOnly Property ConfigurationManager As New ConfigurationManager(Me)

        Friend Sub New(ByVal lines As String())
            docType = [Enum].Parse(GetType(swDocumentTypes_e), "swDoc" & lines(0).Trim(), True)
            configNames = lines(1).Split(","c)
            For Each line In lines.Skip(2)
                Dim fields = line.Split("|"c)
                Features.Add(New Feature(Me, fields(0), fields(1), fields(2).Split(","c)))
            Next
        End Sub

        Public Shadows Function [GetType]() As Integer
            Return docType
        End Function

        Public Function GetConfigurationNames() As String()
            Return configNames
        End Function

        Public Function GetConfigurationByName(ByVal name As String) As Configuration
            Return New Configuration(Me, name)
        End Function

        Public Sub ClearSelection2(ByVal all As Boolean)
            Console.WriteLine("selection cleared")
        End Sub

        Friend Function FeatureByName(ByVal name As String) As Feature
            Return Features.FirstOrDefault(Function(f) f.Name = name)
        End Function
    End Class

    Public Class FeatureManager
        Private ReadOnly doc As ModelDoc2

        Friend Sub New(ByVal doc As ModelDoc2)
            Me.doc = doc
        End Sub

        ' Every feature of the document in order, owned ones too.
        Public Function GetFeatures(ByVal topOnly As Boolean) As Object()
            Return doc.Features.ToArray()
        End Function
    End Class

    Public Class Feature
        Private ReadOnly doc As ModelDoc2
        Private ReadOnly ownerName As String
        Friend ReadOnly SuppressedIn As String()
        Public ReadOnly Property Name As String

        Friend Sub New(ByVal doc As ModelDoc2, ByVal name As String, ByVal ownerName As String, ByVal suppressedIn As String())
            Me.doc = doc
            Me.Name = name
            Me.ownerName = ownerName
            Me.SuppressedIn = suppressedIn
        End Sub

        Public Function GetOwnerFeature() As Feature
            Return doc.FeatureByName(ownerName)
        End Function

        ' One flag a configuration name, in the order given.
        Public Function IsSuppressed2(ByVal opts As swInConfigurationOpts_e, ByVal configNames As String()) As Boolean()
            Return configNames.Select(Function(c) SuppressedIn.Contains(c)).ToArray()
        End Function

        Public Function Select2(ByVal append As Boolean, ByVal mark As Integer) As Boolean
            Console.WriteLine("selected: " & Name)
            Return True
        End Function
    End Class

    Public Class ConfigurationManager
        Private ReadOnly doc As ModelDoc2

        Friend Sub New(ByVal doc As ModelDoc2)
            Me.doc = doc
        End Sub

        Public ReadOnly Property ActiveConfiguration As Configuration
            Get
                Return doc.GetConfigurationByName(doc.GetConfigurationNames()(0))
            End Get
        End Property
    End Class

    Public Class Configuration
        Private ReadOnly doc As ModelDoc2
        Public ReadOnly Property Name As String

        Friend Sub New(ByVal doc As ModelDoc2, ByVal name As String)
            Me.doc = doc
            Me.Name = name
        End Sub

        ' The named feature's state in this configuration: suppressed or fully resolved.
        Public Function GetComponentSuppressionState(ByVal name As String) As Integer
            Return If(doc.FeatureByName(name).SuppressedIn.Contains(Me.Name),
                swComponentSuppressionState_e.swComponentSuppressed, swComponentSuppressionState_e.swComponentFullyResolved)
        End Function
    End Class
End Namespace
