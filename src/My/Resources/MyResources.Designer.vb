Option Strict On
Option Explicit On


Namespace My.Resources

    '''<summary>
    '''  A strongly-typed resource class, for looking up localized strings, etc.
    '''</summary>
    Friend Class MyResources

        Private Shared _resMgr As Global.System.Resources.ResourceManager

        Private Shared _resCulture As Global.System.Globalization.CultureInfo

        Friend Sub New()
        End Sub

        '''<summary>
        '''  Returns the cached ResourceManager instance used by this class.
        '''</summary>
        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)> _
        Public Shared ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If _resMgr Is Nothing Then
                    _resMgr = New Global.System.Resources.ResourceManager("My.Resources.MyResources", GetType(MyResources).Assembly)
                End If
                Return _resMgr
            End Get
        End Property

        '''<summary>
        '''  Overrides the current thread's CurrentUICulture property for all
        '''  resource lookups using this strongly typed resource class.
        '''</summary>
        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)> _
        Public Shared Property Culture() As Global.System.Globalization.CultureInfo
            Get
                Return _resCulture
            End Get
            Set(ByVal value As Global.System.Globalization.CultureInfo)
                _resCulture = value
            End Set
        End Property
    End Class
End Namespace
