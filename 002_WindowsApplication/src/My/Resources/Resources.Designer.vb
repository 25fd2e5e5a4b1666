Option Strict On
Option Explicit On


Namespace My.Resources
    
    '''<summary>
    '''  A strongly-typed resource class, for looking up localized strings, etc.
    '''</summary>
    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "4.0.0.0"), _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
     Global.System.Runtime.CompilerServices.CompilerGeneratedAttribute(), _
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
                    Dim temp As Global.System.Resources.ResourceManager = New Global.System.Resources.ResourceManager("WindowsApplication.Resources", GetType(Resources).Assembly)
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

        Friend ReadOnly Property _code_all_items() As String
            Get
                Return ResourceManager.GetString("_code_all_items", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _code_all_reading_list() As String
            Get
                Return ResourceManager.GetString("_code_all_reading_list", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _code_choose_another_item_category() As String
            Get
                Return ResourceManager.GetString("_code_choose_another_item_category", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _code_data_loading_in_progress() As String
            Get
                Return ResourceManager.GetString("_code_data_loading_in_progress", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _code_database_items() As String
            Get
                Return ResourceManager.GetString("_code_database_items", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _code_error_creating_feed_list() As String
            Get
                Return ResourceManager.GetString("_code_error_creating_feed_list", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _code_error_creating_group_list() As String
            Get
                Return ResourceManager.GetString("_code_error_creating_group_list", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _code_error_creating_hot_list() As String
            Get
                Return ResourceManager.GetString("_code_error_creating_hot_list", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _code_error_creating_reading_list() As String
            Get
                Return ResourceManager.GetString("_code_error_creating_reading_list", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _code_error_fetch_item_details_db() As String
            Get
                Return ResourceManager.GetString("_code_error_fetch_item_details_db", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _code_error_fetch_items_db() As String
            Get
                Return ResourceManager.GetString("_code_error_fetch_items_db", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _code_error_generating_hotlist() As String
            Get
                Return ResourceManager.GetString("_code_error_generating_hotlist", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _code_error_retrieving_initial_database_items() As String
            Get
                Return ResourceManager.GetString("_code_error_retrieving_initial_database_items", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _code_error_updating_counters() As String
            Get
                Return ResourceManager.GetString("_code_error_updating_counters", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _code_error_while_updating_data() As String
            Get
                Return ResourceManager.GetString("_code_error_while_updating_data", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _code_error_while_updating_entry_status() As String
            Get
                Return ResourceManager.GetString("_code_error_while_updating_entry_status", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _code_error_while_updating_feed_list() As String
            Get
                Return ResourceManager.GetString("_code_error_while_updating_feed_list", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _code_error_while_updating_group_list() As String
            Get
                Return ResourceManager.GetString("_code_error_while_updating_group_list", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _code_feed_list() As String
            Get
                Return ResourceManager.GetString("_code_feed_list", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _code_finished_loading() As String
            Get
                Return ResourceManager.GetString("_code_finished_loading", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _code_group_list() As String
            Get
                Return ResourceManager.GetString("_code_group_list", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _code_loading() As String
            Get
                Return ResourceManager.GetString("_code_loading", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _code_loading_page() As String
            Get
                Return ResourceManager.GetString("_code_loading_page", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _code_logoff() As String
            Get
                Return ResourceManager.GetString("_code_logoff", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _code_mail_body_to_read() As String
            Get
                Return ResourceManager.GetString("_code_mail_body_to_read", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _code_mark_read() As String
            Get
                Return ResourceManager.GetString("_code_mark_read", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _code_mark_saved() As String
            Get
                Return ResourceManager.GetString("_code_mark_saved", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _code_mark_unread() As String
            Get
                Return ResourceManager.GetString("_code_mark_unread", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _code_mark_unsaved() As String
            Get
                Return ResourceManager.GetString("_code_mark_unsaved", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _code_no_item_in_this_category() As String
            Get
                Return ResourceManager.GetString("_code_no_item_in_this_category", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _code_notify_no_unread_item() As String
            Get
                Return ResourceManager.GetString("_code_notify_no_unread_item", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _code_notify_one_unread_item() As String
            Get
                Return ResourceManager.GetString("_code_notify_one_unread_item", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _code_notify_unread_items() As String
            Get
                Return ResourceManager.GetString("_code_notify_unread_items", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _code_operation_last_few_seconds() As String
            Get
                Return ResourceManager.GetString("_code_operation_last_few_seconds", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _code_page_loaded() As String
            Get
                Return ResourceManager.GetString("_code_page_loaded", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _code_saved() As String
            Get
                Return ResourceManager.GetString("_code_saved", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _code_saved_items_list() As String
            Get
                Return ResourceManager.GetString("_code_saved_items_list", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _code_subscriptions() As String
            Get
                Return ResourceManager.GetString("_code_subscriptions", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _code_unable_to_parse_article() As String
            Get
                Return ResourceManager.GetString("_code_unable_to_parse_article", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property readabilty_token() As String
            Get
                Return ResourceManager.GetString("readabilty_token", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property reader_default() As String
            Get
                Return ResourceManager.GetString("reader_default", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property reader_grey_rss() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("reader-grey-rss", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property
    End Module
End Namespace
