Namespace My.Resources
    
    '''<summary>
    '''  A strongly-typed resource class, for looking up localized strings, etc.
    '''</summary>
    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "4.0.0.0"),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
    Friend Class ResHelpTmpl
        
        Private Shared resourceMan As Global.System.Resources.ResourceManager
        
        Private Shared resourceCulture As Global.System.Globalization.CultureInfo
        
        <Global.System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1811:AvoidUncalledPrivateCode")>  _
        Friend Sub New()
            MyBase.New
        End Sub
        
        '''<summary>
        '''  Returns the cached ResourceManager instance used by this class.
        '''</summary>
        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Friend Shared ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If Object.ReferenceEquals(resourceMan, Nothing) Then
                    Dim temp As Global.System.Resources.ResourceManager = New Global.System.Resources.ResourceManager("Models.ResHelpTmpl", GetType(ResHelpTmpl).Assembly)
                    resourceMan = temp
                End If
                Return resourceMan
            End Get
        End Property
        
        '''<summary>
        '''  Overrides the current thread's CurrentUICulture property for all
        '''  resource lookups using this strongly typed resource class.
        '''</summary>
        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Friend Shared Property Culture() As Global.System.Globalization.CultureInfo
            Get
                Return resourceCulture
            End Get
            Set
                resourceCulture = value
            End Set
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to the HELP_FORMULA_EN text.
        '''</summary>
        Friend Shared ReadOnly Property HELP_FORMULA_EN() As String
            Get
                Return ResourceManager.GetString("HELP_FORMULA_EN", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to the HELP_FORMULA_JP text.
        '''</summary>
        Friend Shared ReadOnly Property HELP_FORMULA_JP() As String
            Get
                Return ResourceManager.GetString("HELP_FORMULA_JP", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to the HELP_MAKE_PARAM_EN text.
        '''</summary>
        Friend Shared ReadOnly Property HELP_MAKE_PARAM_EN() As String
            Get
                Return ResourceManager.GetString("HELP_MAKE_PARAM_EN", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to the HELP_MAKE_PARAM_JP text.
        '''</summary>
        Friend Shared ReadOnly Property HELP_MAKE_PARAM_JP() As String
            Get
                Return ResourceManager.GetString("HELP_MAKE_PARAM_JP", resourceCulture)
            End Get
        End Property
    End Class
End Namespace
