Namespace My.Resources

    '''<summary>
    '''  A strongly-typed resource class, for looking up localized strings, etc.
    '''</summary>
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "4.0.0.0")> _
    Friend Class FiveDEPFDataSrc

        Private Shared resourceMan As Global.System.Resources.ResourceManager

        Private Shared resourceCulture As Global.System.Globalization.CultureInfo

        Friend Sub New()
        End Sub

        '''<summary>
        '''  Returns the cached ResourceManager instance used by this class.
        '''</summary>
        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)> _
        Friend Shared ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If Object.ReferenceEquals(resourceMan, Nothing) Then
                    Dim temp As Global.System.Resources.ResourceManager = New Global.System.Resources.ResourceManager("FiveDEPFDataSrc.FiveDEPFDataSrc", GetType(FiveDEPFDataSrc).Assembly)
                    resourceMan = temp
                End If
                Return resourceMan
            End Get
        End Property

        '''<summary>
        '''  Overrides the current thread's CurrentUICulture property for all
        '''  resource lookups using this strongly typed resource class.
        '''</summary>
        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)> _
        Friend Shared Property Culture() As Global.System.Globalization.CultureInfo
            Get
                Return resourceCulture
            End Get
            Set(ByVal value As Global.System.Globalization.CultureInfo)
                resourceCulture = value
            End Set
        End Property

        '''<summary>
        '''  Looks up a localized string similar to A communication error has occured when reaching the 5D LAC web interface.
        '''Please contact support, the error message returned is:
        '''{0}.
        '''</summary>
        Friend Shared ReadOnly Property ERROR_RETURNED_WS() As String
            Get
                Return ResourceManager.GetString("ERROR_RETURNED_WS", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to No object specified.
        '''</summary>
        Friend Shared ReadOnly Property NO_OBJECT_SPECIFIED() As String
            Get
                Return ResourceManager.GetString("NO_OBJECT_SPECIFIED", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Only one object should be retrieved.
        '''</summary>
        Friend Shared ReadOnly Property SINGLE_OBJECT_RETRIEVED() As String
            Get
                Return ResourceManager.GetString("SINGLE_OBJECT_RETRIEVED", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to 5d object data update is not supported.
        '''</summary>
        Friend Shared ReadOnly Property UPDATE_NOT_SUPPORTED() As String
            Get
                Return ResourceManager.GetString("UPDATE_NOT_SUPPORTED", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to The 5d web interface is not responding. Check if server is up: {0} and the web services are properly installed..
        '''</summary>
        Friend Shared ReadOnly Property WS_DOES_NOT_RESPOND() As String
            Get
                Return ResourceManager.GetString("WS_DOES_NOT_RESPOND", resourceCulture)
            End Get
        End Property
    End Class
End Namespace
