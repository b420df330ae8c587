Namespace My.Resources
    
    '''<summary>
    '''  A strongly-typed resource class, for looking up localized strings, etc.
    '''</summary>
    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "4.0.0.0"), _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
     Global.Microsoft.VisualBasic.HideModuleNameAttribute()> _
    Friend Module Resources

        Private resourceMan As Global.System.Resources.ResourceManager

        Private resourceCulture As Global.System.Globalization.CultureInfo

        '''<summary>
        '''  Returns the cached ResourceManager instance used by this class.
        '''</summary>
        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)> _
        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If Object.ReferenceEquals(resourceMan, Nothing) Then
                    Dim temp As Global.System.Resources.ResourceManager = New Global.System.Resources.ResourceManager("BizControls.Resources", GetType(Resources).Assembly)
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
        Friend Property Culture() As Global.System.Globalization.CultureInfo
            Get
                Return resourceCulture
            End Get
            Set(ByVal value As Global.System.Globalization.CultureInfo)
                resourceCulture = value
            End Set
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Already exists the field ID = {0}.
        '''</summary>
        Friend ReadOnly Property AllFormsMsgIdAlreadyExists() As String
            Get
                Return ResourceManager.GetString("AllFormsMsgIdAlreadyExists", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Text {0} not found in the current module.
        '''</summary>
        Friend ReadOnly Property AllFormsMsgTxtNotFound() As String
            Get
                Return ResourceManager.GetString("AllFormsMsgTxtNotFound", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to The value of the field {0} is not permitted.
        '''</summary>
        Friend ReadOnly Property AllFormsMsgValidationError() As String
            Get
                Return ResourceManager.GetString("AllFormsMsgValidationError", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to The {0} module is not enabled.
        '''</summary>
        Friend ReadOnly Property AllFormsTitleModuleOff() As String
            Get
                Return ResourceManager.GetString("AllFormsTitleModuleOff", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property clear_16() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("clear_16", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property loading_anim_16() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("loading_anim_16", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property panel_arrow_down_16() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("panel_arrow_down_16", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property panel_arrow_left_16() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("panel_arrow_left_16", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property panel_arrow_right_16() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("panel_arrow_right_16", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property panel_arrow_up_16() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("panel_arrow_up_16", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property scroll_first_dbl_16() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("scroll_first_dbl_16", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property scroll_first_dbl_box_16() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("scroll_first_dbl_box_16", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property scroll_last_dbl_16() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("scroll_last_dbl_16", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property scroll_last_dbl_box_16() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("scroll_last_dbl_box_16", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property scroll_next_box_16() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("scroll_next_box_16", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property scroll_next_dbl_16() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("scroll_next_dbl_16", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property scroll_previous_box_16() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("scroll_previous_box_16", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property scroll_previous_dbl_16() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("scroll_previous_dbl_16", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property search_16() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("search_16", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to This form is off mode and all accounts are available .
        '''</summary>
        Friend ReadOnly Property StructureFormAccountsOffMode() As String
            Get
                Return ResourceManager.GetString("StructureFormAccountsOffMode", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Dictionary Account Types.
        '''</summary>
        Friend ReadOnly Property StructureFormDictAcctType() As String
            Get
                Return ResourceManager.GetString("StructureFormDictAcctType", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to The chart of account with Id: ‘{0}’ already exists.
        '''</summary>
        Friend ReadOnly Property StructureFormMsgAlreadyExists() As String
            Get
                Return ResourceManager.GetString("StructureFormMsgAlreadyExists", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Are you sure you want to save the changes and make the update?.
        '''</summary>
        Friend ReadOnly Property StructureFormMsgChange() As String
            Get
                Return ResourceManager.GetString("StructureFormMsgChange", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Do you want to delete the selected row(s)?.
        '''</summary>
        Friend ReadOnly Property StructureFormMsgDeleteRows() As String
            Get
                Return ResourceManager.GetString("StructureFormMsgDeleteRows", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Please enter a value for ID and Description fields..
        '''</summary>
        Friend ReadOnly Property StructureFormMsgFieldObligatory() As String
            Get
                Return ResourceManager.GetString("StructureFormMsgFieldObligatory", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to The length of field ID exceeds the maximum.
        '''</summary>
        Friend ReadOnly Property StructureFormMsgFieldTooLong() As String
            Get
                Return ResourceManager.GetString("StructureFormMsgFieldTooLong", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to There are invalid characters in the ID field.
        '''</summary>
        Friend ReadOnly Property StructureFormMsgInvalidChars() As String
            Get
                Return ResourceManager.GetString("StructureFormMsgInvalidChars", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Row with Account Id = {0}, Account Name = {1}, SubLevel = {2}, Bold = {3}, UnderLined = {4}, Italic = {5}, Account type = {6}.
        '''</summary>
        Friend ReadOnly Property StructureFormRowInfoAccounts() As String
            Get
                Return ResourceManager.GetString("StructureFormRowInfoAccounts", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property tab_wait_16() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("tab_wait_16", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property wait_anim_blue_16() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("wait_anim_blue_16", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property wait_anim_orange_16() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("wait_anim_orange_16", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property zoom_minus_16() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("zoom_minus_16", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property zoom_plus_16() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("zoom_plus_16", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property
    End Module
End Namespace
