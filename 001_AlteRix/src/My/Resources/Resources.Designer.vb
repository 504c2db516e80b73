Option Strict On
Option Explicit On

Imports System

Namespace My.Resources
    
    '''<summary>
    '''  A strongly-typed resource class, for looking up localized strings, etc.
    '''</summary>
    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "4.0.0.0"),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.Runtime.CompilerServices.CompilerGeneratedAttribute(),  _
     Global.Microsoft.VisualBasic.HideModuleNameAttribute()>  _
    Friend Module Resources
        
        Private resourceMan As Global.System.Resources.ResourceManager
        
        Private resourceCulture As Global.System.Globalization.CultureInfo
        
        '''<summary>
        '''  Returns the cached ResourceManager instance used by this class.
        '''</summary>
        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If Object.ReferenceEquals(resourceMan, Nothing) Then
                    Dim temp As Global.System.Resources.ResourceManager = New Global.System.Resources.ResourceManager("AlteRix.Properties.Resources", GetType(Resources).Assembly)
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
        Friend Property Culture() As Global.System.Globalization.CultureInfo
            Get
                Return resourceCulture
            End Get
            Set
                resourceCulture = value
            End Set
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to - Total Size: {1}, Free Space: {2}.
        '''</summary>
        Friend ReadOnly Property _0_Total_Size_1_Free_Space_2() As String
            Get
                Return ResourceManager.GetString("_0_Total_Size_1_Free_Space_2", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to (32-bit).
        '''</summary>
        Friend ReadOnly Property _32_bit() As String
            Get
                Return ResourceManager.GetString("_32_bit", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to (64-bit).
        '''</summary>
        Friend ReadOnly Property _64_bit() As String
            Get
                Return ResourceManager.GetString("_64_bit", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to A group with this name already exists..
        '''</summary>
        Friend ReadOnly Property A_group_with_this_name_already() As String
            Get
                Return ResourceManager.GetString("A_group_with_this_name_already", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to About.
        '''</summary>
        Friend ReadOnly Property About() As String
            Get
                Return ResourceManager.GetString("About", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Accessed.
        '''</summary>
        Friend ReadOnly Property Accessed() As String
            Get
                Return ResourceManager.GetString("Accessed", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Actions.
        '''</summary>
        Friend ReadOnly Property Actions() As String
            Get
                Return ResourceManager.GetString("Actions", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property actions_configure_128_72() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("actions_configure_128_72", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property actions_force_uninstall_128_72() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("actions_force_uninstall_128_72", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property actions_group__close_128_72() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("actions_group__close_128_72", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property actions_group__next_128_72() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("actions_group__next_128_72", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property actions_group_add_128_72() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("actions_group_add_128_72", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property actions_moveapplication_128_72() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("actions_moveapplication_128_72", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property actions_refresh_128_72() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("actions_refresh_128_72", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property actions_repair_128_72() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("actions_repair_128_72", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property actions_search_128_72() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("actions_search_128_72", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property actions_snapshot_uninstall_128_72() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("actions_snapshot_uninstall_128_72", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Add.
        '''</summary>
        Friend ReadOnly Property Add() As String
            Get
                Return ResourceManager.GetString("Add", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Add Application Manually.
        '''</summary>
        Friend ReadOnly Property Add_Application_Manually() As String
            Get
                Return ResourceManager.GetString("Add_Application_Manually", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Add new startup item.
        '''</summary>
        Friend ReadOnly Property Add_new_startup_item() As String
            Get
                Return ResourceManager.GetString("Add_new_startup_item", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Add to Exclude list.
        '''</summary>
        Friend ReadOnly Property Add_to_Exclude_list() As String
            Get
                Return ResourceManager.GetString("Add_to_Exclude_list", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Advanced Actions.
        '''</summary>
        Friend ReadOnly Property Advanced_Actions() As String
            Get
                Return ResourceManager.GetString("Advanced_Actions", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Advanced Details.
        '''</summary>
        Friend ReadOnly Property Advanced_Details() As String
            Get
                Return ResourceManager.GetString("Advanced_Details", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to All traces were successfully removed..
        '''</summary>
        Friend ReadOnly Property All_traces_were_successfully_r() As String
            Get
                Return ResourceManager.GetString("All_traces_were_successfully_r", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to AlteRix has detected the installation of {0}..
        '''</summary>
        Friend ReadOnly Property AlteRix_has_detecte() As String
            Get
                Return ResourceManager.GetString("AlteRix_has_detecte", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Analyzing hard drive....
        '''</summary>
        Friend ReadOnly Property Analyzing_Hard_Drive() As String
            Get
                Return ResourceManager.GetString("Analyzing_Hard_Drive", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Analyzing installed programs....
        '''</summary>
        Friend ReadOnly Property Analyzing_installed_programs() As String
            Get
                Return ResourceManager.GetString("Analyzing_installed_programs", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Application setup is not detected yet. Start the setup of the application now..
        '''</summary>
        Friend ReadOnly Property Application_setup_is_not_detec() As String
            Get
                Return ResourceManager.GetString("Application_setup_is_not_detec", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Application Info.
        '''</summary>
        Friend ReadOnly Property ApplicationInfo() As String
            Get
                Return ResourceManager.GetString("ApplicationInfo", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to AutoFit Columns Width.
        '''</summary>
        Friend ReadOnly Property AutoFit_Columns_Width() As String
            Get
                Return ResourceManager.GetString("AutoFit_Columns_Width", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Available Snapshots.
        '''</summary>
        Friend ReadOnly Property Available_Snapshots() As String
            Get
                Return ResourceManager.GetString("Available_Snapshots", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Backup and Restore.
        '''</summary>
        Friend ReadOnly Property Backup_and_Restore() As String
            Get
                Return ResourceManager.GetString("Backup_and_Restore", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Backup System settings.
        '''</summary>
        Friend ReadOnly Property Backup_System_settings() As String
            Get
                Return ResourceManager.GetString("Backup_System_settings", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Black.
        '''</summary>
        Friend ReadOnly Property Black() As String
            Get
                Return ResourceManager.GetString("Black", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Blue.
        '''</summary>
        Friend ReadOnly Property Blue() As String
            Get
                Return ResourceManager.GetString("Blue", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Broken.
        '''</summary>
        Friend ReadOnly Property Broken() As String
            Get
                Return ResourceManager.GetString("Broken", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to bytes.
        '''</summary>
        Friend ReadOnly Property bytes() As String
            Get
                Return ResourceManager.GetString("bytes", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Can't find the application in the list?.
        '''</summary>
        Friend ReadOnly Property Can_t_find_application_in_the_() As String
            Get
                Return ResourceManager.GetString("Can_t_find_application_in_the_", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Cancel.
        '''</summary>
        Friend ReadOnly Property Cancel() As String
            Get
                Return ResourceManager.GetString("Cancel", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Cancel Selected.
        '''</summary>
        Friend ReadOnly Property Cancel_Selected() As String
            Get
                Return ResourceManager.GetString("Cancel_Selected", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Canceled.
        '''</summary>
        Friend ReadOnly Property Canceled() As String
            Get
                Return ResourceManager.GetString("Canceled", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Change.
        '''</summary>
        Friend ReadOnly Property Change() As String
            Get
                Return ResourceManager.GetString("Change", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Change icon.
        '''</summary>
        Friend ReadOnly Property Change_icon() As String
            Get
                Return ResourceManager.GetString("Change_icon", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Check for Updates.
        '''</summary>
        Friend ReadOnly Property Check_for_Updates() As String
            Get
                Return ResourceManager.GetString("Check_for_Updates", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Check for updates on startup.
        '''</summary>
        Friend ReadOnly Property Check_for_updates_on_startup() As String
            Get
                Return ResourceManager.GetString("Check_for_updates_on_startup", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Checking for new applications....
        '''</summary>
        Friend ReadOnly Property Checking_for_new_applications() As String
            Get
                Return ResourceManager.GetString("Checking_for_new_applications", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Clean Up.
        '''</summary>
        Friend ReadOnly Property Clean_Up() As String
            Get
                Return ResourceManager.GetString("Clean_Up", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Click the "{0}" button to install it..
        '''</summary>
        Friend ReadOnly Property Click_Check_for_Update_button() As String
            Get
                Return ResourceManager.GetString("Click_Check_for_Update_button", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Click "{0}" once the application's own uninstaller has finished..
        '''</summary>
        Friend ReadOnly Property Click_Clean_Up_once_the_applic() As String
            Get
                Return ResourceManager.GetString("Click_Clean_Up_once_the_applic", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Click here to update.
        '''</summary>
        Friend ReadOnly Property Click_here_to_update() As String
            Get
                Return ResourceManager.GetString("Click_here_to_update", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Click the OK button to continue..
        '''</summary>
        Friend ReadOnly Property Click_OK_button_to_continue() As String
            Get
                Return ResourceManager.GetString("Click_OK_button_to_continue", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Close.
        '''</summary>
        Friend ReadOnly Property Close() As String
            Get
                Return ResourceManager.GetString("Close", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Comments.
        '''</summary>
        Friend ReadOnly Property Comments() As String
            Get
                Return ResourceManager.GetString("Comments", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Contact us.
        '''</summary>
        Friend ReadOnly Property Contact_us() As String
            Get
                Return ResourceManager.GetString("Contact_us", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Continue.
        '''</summary>
        Friend ReadOnly Property ContinueText() As String
            Get
                Return ResourceManager.GetString("ContinueText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Copy All.
        '''</summary>
        Friend ReadOnly Property Copy_All() As String
            Get
                Return ResourceManager.GetString("Copy_All", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Copy to Clipboard.
        '''</summary>
        Friend ReadOnly Property Copy_to_Clipboard() As String
            Get
                Return ResourceManager.GetString("Copy_to_Clipboard", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Copyright (c) {0} by {1}.
        '''</summary>
        Friend ReadOnly Property Copyright_c_0_by_1() As String
            Get
                Return ResourceManager.GetString("Copyright_c_0_by_1", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Create.
        '''</summary>
        Friend ReadOnly Property Create() As String
            Get
                Return ResourceManager.GetString("Create", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Create new group.
        '''</summary>
        Friend ReadOnly Property Create_new_group() As String
            Get
                Return ResourceManager.GetString("Create_new_group", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Create report.
        '''</summary>
        Friend ReadOnly Property Create_report() As String
            Get
                Return ResourceManager.GetString("Create_report", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Custom Color Scheme.
        '''</summary>
        Friend ReadOnly Property Custom_Color_Scheme0() As String
            Get
                Return ResourceManager.GetString("Custom_Color_Scheme0", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Default Translator.
        '''</summary>
        Friend ReadOnly Property Default_Translator() As String
            Get
                Return ResourceManager.GetString("Default_Translator", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Default.
        '''</summary>
        Friend ReadOnly Property DefaultText() As String
            Get
                Return ResourceManager.GetString("DefaultText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Delete from Installed Programs.
        '''</summary>
        Friend ReadOnly Property Delete_from_Installed_Programs() As String
            Get
                Return ResourceManager.GetString("Delete_from_Installed_Programs", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Description.
        '''</summary>
        Friend ReadOnly Property Description() As String
            Get
                Return ResourceManager.GetString("Description", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Detect new apps automatically.
        '''</summary>
        Friend ReadOnly Property Detect_new_apps_automatically() As String
            Get
                Return ResourceManager.GetString("Detect_new_apps_automatically", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Detected Changes.
        '''</summary>
        Friend ReadOnly Property Detected_Changes() As String
            Get
                Return ResourceManager.GetString("Detected_Changes", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Do not show this window again.
        '''</summary>
        Friend ReadOnly Property Do_not_show_this_window_again() As String
            Get
                Return ResourceManager.GetString("Do_not_show_this_window_again", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Double-click on the list item to edit its value..
        '''</summary>
        Friend ReadOnly Property Double_click_on_the_list_item_() As String
            Get
                Return ResourceManager.GetString("Double_click_on_the_list_item_", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Edit.
        '''</summary>
        Friend ReadOnly Property Edit() As String
            Get
                Return ResourceManager.GetString("Edit", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Edit Registry.
        '''</summary>
        Friend ReadOnly Property Edit_Registry() As String
            Get
                Return ResourceManager.GetString("Edit_Registry", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Edit startup item.
        '''</summary>
        Friend ReadOnly Property Edit_startup_item() As String
            Get
                Return ResourceManager.GetString("Edit_startup_item", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Entire Folder.
        '''</summary>
        Friend ReadOnly Property Entire_Folder() As String
            Get
                Return ResourceManager.GetString("Entire_Folder", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Entire Sub Key.
        '''</summary>
        Friend ReadOnly Property Entire_Sub_Key() As String
            Get
                Return ResourceManager.GetString("Entire_Sub_Key", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Error.
        '''</summary>
        Friend ReadOnly Property ErrorText() As String
            Get
                Return ResourceManager.GetString("ErrorText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Exclude List.
        '''</summary>
        Friend ReadOnly Property Exclude_List() As String
            Get
                Return ResourceManager.GetString("Exclude_List", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Failed to delete the junction point..
        '''</summary>
        Friend ReadOnly Property FailedToDeleteTheJunctionPoint() As String
            Get
                Return ResourceManager.GetString("FailedToDeleteTheJunctionPoint", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Failed to move the directory {0}..
        '''</summary>
        Friend ReadOnly Property FailedToMoveDirectory0() As String
            Get
                Return ResourceManager.GetString("FailedToMoveDirectory0", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to File System.
        '''</summary>
        Friend ReadOnly Property File_System() As String
            Get
                Return ResourceManager.GetString("File_System", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Files.
        '''</summary>
        Friend ReadOnly Property Files() As String
            Get
                Return ResourceManager.GetString("Files", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Fonts.
        '''</summary>
        Friend ReadOnly Property Fonts() As String
            Get
                Return ResourceManager.GetString("Fonts", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Force Uninstall.
        '''</summary>
        Friend ReadOnly Property Force_Uninstall() As String
            Get
                Return ResourceManager.GetString("Force_Uninstall", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Unattended Mode.
        '''</summary>
        Friend ReadOnly Property Force_Uninstall_Unattended_Mod() As String
            Get
                Return ResourceManager.GetString("Force_Uninstall_Unattended_Mod", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Found remnant.
        '''</summary>
        Friend ReadOnly Property Found_remnant() As String
            Get
                Return ResourceManager.GetString("Found_remnant", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Free user.
        '''</summary>
        Friend ReadOnly Property FreeUser() As String
            Get
                Return ResourceManager.GetString("FreeUser", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Full Refresh (Delete AlteRix Cache).
        '''</summary>
        Friend ReadOnly Property Full_Refresh_Delete_Smarty_Cac() As String
            Get
                Return ResourceManager.GetString("Full_Refresh_Delete_Smarty_Cac", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to GB.
        '''</summary>
        Friend ReadOnly Property GB() As String
            Get
                Return ResourceManager.GetString("GB", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to General.
        '''</summary>
        Friend ReadOnly Property General() As String
            Get
                Return ResourceManager.GetString("General", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Group.
        '''</summary>
        Friend ReadOnly Property Group() As String
            Get
                Return ResourceManager.GetString("Group", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Groups.
        '''</summary>
        Friend ReadOnly Property Groups() As String
            Get
                Return ResourceManager.GetString("Groups", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Help.
        '''</summary>
        Friend ReadOnly Property Help() As String
            Get
                Return ResourceManager.GetString("Help", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property help_about_128_72() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("help_about_128_72", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Help Topics.
        '''</summary>
        Friend ReadOnly Property Help_Topics() As String
            Get
                Return ResourceManager.GetString("Help_Topics", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to I have a license.
        '''</summary>
        Friend ReadOnly Property I_have_a_license() As String
            Get
                Return ResourceManager.GetString("I_have_a_license", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Icons.
        '''</summary>
        Friend ReadOnly Property Icons() As String
            Get
                Return ResourceManager.GetString("Icons", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Include to Snapshot.
        '''</summary>
        Friend ReadOnly Property Include_to_Snapshot() As String
            Get
                Return ResourceManager.GetString("Include_to_Snapshot", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Include to the List.
        '''</summary>
        Friend ReadOnly Property Include_to_the_List() As String
            Get
                Return ResourceManager.GetString("Include_to_the_List", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Incomplete Uninstallations.
        '''</summary>
        Friend ReadOnly Property Incomplete_Uninstallations() As String
            Get
                Return ResourceManager.GetString("Incomplete_Uninstallations", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Information.
        '''</summary>
        Friend ReadOnly Property Information() As String
            Get
                Return ResourceManager.GetString("Information", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Install.
        '''</summary>
        Friend ReadOnly Property Install() As String
            Get
                Return ResourceManager.GetString("Install", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Install Location.
        '''</summary>
        Friend ReadOnly Property Install_Location() As String
            Get
                Return ResourceManager.GetString("Install_Location", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Installed.
        '''</summary>
        Friend ReadOnly Property Installed() As String
            Get
                Return ResourceManager.GetString("Installed", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Installed Programs.
        '''</summary>
        Friend ReadOnly Property Installed_Programs() As String
            Get
                Return ResourceManager.GetString("Installed_Programs", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Installed apps.
        '''</summary>
        Friend ReadOnly Property InstalledApps() As String
            Get
                Return ResourceManager.GetString("InstalledApps", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Item name:.
        '''</summary>
        Friend ReadOnly Property Item_Name() As String
            Get
                Return ResourceManager.GetString("Item_Name", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to A junction point already exists at {0}..
        '''</summary>
        Friend ReadOnly Property JunctionPointAlreadyExistsAt0() As String
            Get
                Return ResourceManager.GetString("JunctionPointAlreadyExistsAt0", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to KB.
        '''</summary>
        Friend ReadOnly Property KB() As String
            Get
                Return ResourceManager.GetString("KB", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Language.
        '''</summary>
        Friend ReadOnly Property Language() As String
            Get
                Return ResourceManager.GetString("Language", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Large icons.
        '''</summary>
        Friend ReadOnly Property Large_icons() As String
            Get
                Return ResourceManager.GetString("Large_icons", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to less than.
        '''</summary>
        Friend ReadOnly Property less_than() As String
            Get
                Return ResourceManager.GetString("less_than", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Licensed to.
        '''</summary>
        Friend ReadOnly Property Licensed_to() As String
            Get
                Return ResourceManager.GetString("Licensed_to", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Lifetime.
        '''</summary>
        Friend ReadOnly Property Lifetime() As String
            Get
                Return ResourceManager.GetString("Lifetime", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to List Font.
        '''</summary>
        Friend ReadOnly Property List_Font() As String
            Get
                Return ResourceManager.GetString("List_Font", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to List View.
        '''</summary>
        Friend ReadOnly Property List_View() As String
            Get
                Return ResourceManager.GetString("List_View", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Loading....
        '''</summary>
        Friend ReadOnly Property Loading() As String
            Get
                Return ResourceManager.GetString("Loading", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Local Disk.
        '''</summary>
        Friend ReadOnly Property Local_Disk() As String
            Get
                Return ResourceManager.GetString("Local_Disk", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to MB.
        '''</summary>
        Friend ReadOnly Property MB() As String
            Get
                Return ResourceManager.GetString("MB", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Menu Font.
        '''</summary>
        Friend ReadOnly Property Menu_Font() As String
            Get
                Return ResourceManager.GetString("Menu_Font", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Modified.
        '''</summary>
        Friend ReadOnly Property Modified() As String
            Get
                Return ResourceManager.GetString("Modified", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to More Colors.
        '''</summary>
        Friend ReadOnly Property More_Colors() As String
            Get
                Return ResourceManager.GetString("More_Colors", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to more than.
        '''</summary>
        Friend ReadOnly Property more_than() As String
            Get
                Return ResourceManager.GetString("more_than", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to more than one selected.
        '''</summary>
        Friend ReadOnly Property more_than_one_selected() As String
            Get
                Return ResourceManager.GetString("more_than_one_selected", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Move to Group.
        '''</summary>
        Friend ReadOnly Property Move_to_Group() As String
            Get
                Return ResourceManager.GetString("Move_to_Group", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Move Application.
        '''</summary>
        Friend ReadOnly Property MoveApplication() As String
            Get
                Return ResourceManager.GetString("MoveApplication", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to My Computer.
        '''</summary>
        Friend ReadOnly Property My_Computer() As String
            Get
                Return ResourceManager.GetString("My_Computer", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to n/a.
        '''</summary>
        Friend ReadOnly Property n_a() As String
            Get
                Return ResourceManager.GetString("n_a", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Name.
        '''</summary>
        Friend ReadOnly Property Name() As String
            Get
                Return ResourceManager.GetString("Name", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to New apps have not been found..
        '''</summary>
        Friend ReadOnly Property New_apps_have_not_been_found() As String
            Get
                Return ResourceManager.GetString("New_apps_have_not_been_found", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to A new version is available!.
        '''</summary>
        Friend ReadOnly Property New_version_is_available() As String
            Get
                Return ResourceManager.GetString("New_version_is_available", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Newly Installed.
        '''</summary>
        Friend ReadOnly Property Newly_Installed() As String
            Get
                Return ResourceManager.GetString("Newly_Installed", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Next Application.
        '''</summary>
        Friend ReadOnly Property Next_Application() As String
            Get
                Return ResourceManager.GetString("Next_Application", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to No.
        '''</summary>
        Friend ReadOnly Property No() As String
            Get
                Return ResourceManager.GetString("No", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to No Groups.
        '''</summary>
        Friend ReadOnly Property No_Groups() As String
            Get
                Return ResourceManager.GetString("No_Groups", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to No remnants were found..
        '''</summary>
        Friend ReadOnly Property No_remnants_were_found() As String
            Get
                Return ResourceManager.GetString("No_remnants_were_found", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to No updates available. Please check again later..
        '''</summary>
        Friend ReadOnly Property No_updates_available_Please_ch() As String
            Get
                Return ResourceManager.GetString("No_updates_available_Please_ch", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Note: This action will not remove the application from your computer..
        '''</summary>
        Friend ReadOnly Property Note_This_action_will_not_remo() As String
            Get
                Return ResourceManager.GetString("Note_This_action_will_not_remo", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to OK.
        '''</summary>
        Friend ReadOnly Property OK() As String
            Get
                Return ResourceManager.GetString("OK", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Only the NTFS file system is supported..
        '''</summary>
        Friend ReadOnly Property OnlyTheNTFSFileSystemIsSupported() As String
            Get
                Return ResourceManager.GetString("OnlyTheNTFSFileSystemIsSupported", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Open Location.
        '''</summary>
        Friend ReadOnly Property Open_Location() As String
            Get
                Return ResourceManager.GetString("Open_Location", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Open Log File.
        '''</summary>
        Friend ReadOnly Property Open_Log_File() As String
            Get
                Return ResourceManager.GetString("Open_Log_File", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Path.
        '''</summary>
        Friend ReadOnly Property Path() As String
            Get
                Return ResourceManager.GetString("Path", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Path or registry entry to add:.
        '''</summary>
        Friend ReadOnly Property Path_or_registry_entry_to_add_() As String
            Get
                Return ResourceManager.GetString("Path_or_registry_entry_to_add_", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Path to executable (.exe) file:.
        '''</summary>
        Friend ReadOnly Property Path_to_executable_exe_file() As String
            Get
                Return ResourceManager.GetString("Path_to_executable_exe_file", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Please enter backup name.
        '''</summary>
        Friend ReadOnly Property Please_enter_backup_name() As String
            Get
                Return ResourceManager.GetString("Please_enter_backup_name", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Please restart your computer to complete the uninstall..
        '''</summary>
        Friend ReadOnly Property Please_restart_to_complete_the_uninstall() As String
            Get
                Return ResourceManager.GetString("Please_restart_to_complete_the_uninstall", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Please verify the information below..
        '''</summary>
        Friend ReadOnly Property Please_verify_the_information_() As String
            Get
                Return ResourceManager.GetString("Please_verify_the_information_", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Please wait....
        '''</summary>
        Friend ReadOnly Property Please_wait() As String
            Get
                Return ResourceManager.GetString("Please_wait", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Please wait. Creating post-install snapshot....
        '''</summary>
        Friend ReadOnly Property Please_wait_Creating_post_inst() As String
            Get
                Return ResourceManager.GetString("Please_wait_Creating_post_inst", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Please wait. Creating pre-install snapshot....
        '''</summary>
        Friend ReadOnly Property Please_wait_Creating_pre_insta() As String
            Get
                Return ResourceManager.GetString("Please_wait_Creating_pre_insta", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Please wait. AlteRix clean-up in progress....
        '''</summary>
        Friend ReadOnly Property Please_wait_Smarty_Clean_up_in() As String
            Get
                Return ResourceManager.GetString("Please_wait_Smarty_Clean_up_in", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Possible Broken Installations.
        '''</summary>
        Friend ReadOnly Property Possible_Broken_Installations() As String
            Get
                Return ResourceManager.GetString("Possible_Broken_Installations", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Post-install snapshot created successfully..
        '''</summary>
        Friend ReadOnly Property Post_install_snapshot_created_() As String
            Get
                Return ResourceManager.GetString("Post_install_snapshot_created_", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Pre-install system snapshot created successfully..
        '''</summary>
        Friend ReadOnly Property Pre_install_system_snapshot_cr() As String
            Get
                Return ResourceManager.GetString("Pre_install_system_snapshot_cr", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Processed keys.
        '''</summary>
        Friend ReadOnly Property Processed_keys() As String
            Get
                Return ResourceManager.GetString("Processed_keys", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Processing application.
        '''</summary>
        Friend ReadOnly Property Processing_application() As String
            Get
                Return ResourceManager.GetString("Processing_application", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Processing application {0} of {1}.
        '''</summary>
        Friend ReadOnly Property Processing_application_0_of_1() As String
            Get
                Return ResourceManager.GetString("Processing_application_0_of_1", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Program file (*.exe).
        '''</summary>
        Friend ReadOnly Property Program_file() As String
            Get
                Return ResourceManager.GetString("Program_file", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Publisher.
        '''</summary>
        Friend ReadOnly Property Publisher() As String
            Get
                Return ResourceManager.GetString("Publisher", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Refresh.
        '''</summary>
        Friend ReadOnly Property Refresh() As String
            Get
                Return ResourceManager.GetString("Refresh", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Registry.
        '''</summary>
        Friend ReadOnly Property Registry() As String
            Get
                Return ResourceManager.GetString("Registry", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Registry (All Users).
        '''</summary>
        Friend ReadOnly Property Registry_All_Users() As String
            Get
                Return ResourceManager.GetString("Registry_All_Users", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Registry analysis.
        '''</summary>
        Friend ReadOnly Property Registry_analysis() As String
            Get
                Return ResourceManager.GetString("Registry_analysis", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Registry Backup.
        '''</summary>
        Friend ReadOnly Property Registry_Backup() As String
            Get
                Return ResourceManager.GetString("Registry_Backup", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Registry (Current User).
        '''</summary>
        Friend ReadOnly Property Registry_Current_User() As String
            Get
                Return ResourceManager.GetString("Registry_Current_User", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Registry Key.
        '''</summary>
        Friend ReadOnly Property Registry_Key() As String
            Get
                Return ResourceManager.GetString("Registry_Key", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Registry Run Once (All Users).
        '''</summary>
        Friend ReadOnly Property Registry_Run_Once_All_Users() As String
            Get
                Return ResourceManager.GetString("Registry_Run_Once_All_Users", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Registry Run Once (Current User).
        '''</summary>
        Friend ReadOnly Property Registry_Run_Once_Current_User() As String
            Get
                Return ResourceManager.GetString("Registry_Run_Once_Current_User", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Remove.
        '''</summary>
        Friend ReadOnly Property Remove() As String
            Get
                Return ResourceManager.GetString("Remove", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Remove group.
        '''</summary>
        Friend ReadOnly Property Remove_group() As String
            Get
                Return ResourceManager.GetString("Remove_group", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Repair.
        '''</summary>
        Friend ReadOnly Property Repair() As String
            Get
                Return ResourceManager.GetString("Repair", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Report.
        '''</summary>
        Friend ReadOnly Property Report() As String
            Get
                Return ResourceManager.GetString("Report", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Reset to defaults.
        '''</summary>
        Friend ReadOnly Property Reset_to_defaults() As String
            Get
                Return ResourceManager.GetString("Reset_to_defaults", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Restore Last Registry Backup.
        '''</summary>
        Friend ReadOnly Property Restore_Last_Registry_Backup() As String
            Get
                Return ResourceManager.GetString("Restore_Last_Registry_Backup", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Restore point.
        '''</summary>
        Friend ReadOnly Property Restore_point() As String
            Get
                Return ResourceManager.GetString("Restore_point", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Restore point "{0}" was successfully created..
        '''</summary>
        Friend ReadOnly Property Restore_point_0_were_successfu() As String
            Get
                Return ResourceManager.GetString("Restore_point_0_were_successfu", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Restore point is being created..
        '''</summary>
        Friend ReadOnly Property Restore_point_is_beign_created() As String
            Get
                Return ResourceManager.GetString("Restore_point_is_beign_created", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Resume selected.
        '''</summary>
        Friend ReadOnly Property Resume_selected() As String
            Get
                Return ResourceManager.GetString("Resume_selected", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Save Changes.
        '''</summary>
        Friend ReadOnly Property Save_Changes() As String
            Get
                Return ResourceManager.GetString("Save_Changes", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Save Snapshot.
        '''</summary>
        Friend ReadOnly Property Save_Snapshot() As String
            Get
                Return ResourceManager.GetString("Save_Snapshot", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Search for application.
        '''</summary>
        Friend ReadOnly Property Search_for_application() As String
            Get
                Return ResourceManager.GetString("Search_for_application", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Search Online.
        '''</summary>
        Friend ReadOnly Property Search_Online() As String
            Get
                Return ResourceManager.GetString("Search_Online", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Select the correct path for the application..
        '''</summary>
        Friend ReadOnly Property Select_the_correct_path_for_ap() As String
            Get
                Return ResourceManager.GetString("Select_the_correct_path_for_ap", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Wrong selection. Select a valid path..
        '''</summary>
        Friend ReadOnly Property Select_valid_path() As String
            Get
                Return ResourceManager.GetString("Select_valid_path", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Selected application.
        '''</summary>
        Friend ReadOnly Property Selected_application() As String
            Get
                Return ResourceManager.GetString("Selected_application", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Services.
        '''</summary>
        Friend ReadOnly Property Services() As String
            Get
                Return ResourceManager.GetString("Services", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Set Double-Click Action.
        '''</summary>
        Friend ReadOnly Property Set_Double_Click_Action() As String
            Get
                Return ResourceManager.GetString("Set_Double_Click_Action", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Settings.
        '''</summary>
        Friend ReadOnly Property Settings() As String
            Get
                Return ResourceManager.GetString("Settings", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Show Details.
        '''</summary>
        Friend ReadOnly Property Show_Details() As String
            Get
                Return ResourceManager.GetString("Show_Details", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Silver.
        '''</summary>
        Friend ReadOnly Property Silver() As String
            Get
                Return ResourceManager.GetString("Silver", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Size.
        '''</summary>
        Friend ReadOnly Property Size() As String
            Get
                Return ResourceManager.GetString("Size", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Size filter.
        '''</summary>
        Friend ReadOnly Property SizeFilter() As String
            Get
                Return ResourceManager.GetString("SizeFilter", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Small icons.
        '''</summary>
        Friend ReadOnly Property Small_icons() As String
            Get
                Return ResourceManager.GetString("Small_icons", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Icon similar to (Icon).
        '''</summary>
        Friend ReadOnly Property smarty() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("smarty", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property smarty_logo_72() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("smarty_logo_72", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Snapshot Install.
        '''</summary>
        Friend ReadOnly Property Snapshot_Install() As String
            Get
                Return ResourceManager.GetString("Snapshot_Install", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Snapshot Uninstall.
        '''</summary>
        Friend ReadOnly Property Snapshot_Uninstall() As String
            Get
                Return ResourceManager.GetString("Snapshot_Uninstall", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Some files can not be removed now. They will be removed after a restart..
        '''</summary>
        Friend ReadOnly Property Some_files_can_not_be_removed_() As String
            Get
                Return ResourceManager.GetString("Some_files_can_not_be_removed_", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Special thanks to {0}.
        '''</summary>
        Friend ReadOnly Property SpecialThanks() As String
            Get
                Return ResourceManager.GetString("SpecialThanks", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property splashlogo_blue() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("splashlogo_blue", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property splashlogo_white() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("splashlogo_white", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Standard.
        '''</summary>
        Friend ReadOnly Property Standard() As String
            Get
                Return ResourceManager.GetString("Standard", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Standard Colors.
        '''</summary>
        Friend ReadOnly Property Standard_Colors() As String
            Get
                Return ResourceManager.GetString("Standard_Colors", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Start Application.
        '''</summary>
        Friend ReadOnly Property Start_Application() As String
            Get
                Return ResourceManager.GetString("Start_Application", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Start from:.
        '''</summary>
        Friend ReadOnly Property Start_from() As String
            Get
                Return ResourceManager.GetString("Start_from", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property startup_add_128_72() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("startup_add_128_72", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Startup Folder (All Users).
        '''</summary>
        Friend ReadOnly Property Startup_Folder_All_Users() As String
            Get
                Return ResourceManager.GetString("Startup_Folder_All_Users", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Startup Folder (Current User).
        '''</summary>
        Friend ReadOnly Property Startup_Folder_Current_User() As String
            Get
                Return ResourceManager.GetString("Startup_Folder_Current_User", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Startup Manager.
        '''</summary>
        Friend ReadOnly Property Startup_Manager() As String
            Get
                Return ResourceManager.GetString("Startup_Manager", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Successfully analyzed..
        '''</summary>
        Friend ReadOnly Property Successfully_analyzed() As String
            Get
                Return ResourceManager.GetString("Successfully_analyzed", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Support.
        '''</summary>
        Friend ReadOnly Property Support_link() As String
            Get
                Return ResourceManager.GetString("Support_link", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Support us.
        '''</summary>
        Friend ReadOnly Property Support_us() As String
            Get
                Return ResourceManager.GetString("Support_us", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Thank you for using AlteRix. If you like it, please support us by ordering the full version..
        '''</summary>
        Friend ReadOnly Property Support_us_detail() As String
            Get
                Return ResourceManager.GetString("Support_us_detail", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to System.
        '''</summary>
        Friend ReadOnly Property System() As String
            Get
                Return ResourceManager.GetString("System", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to System components. It's not recommended to uninstall them..
        '''</summary>
        Friend ReadOnly Property System_components_It_s_not_rec() As String
            Get
                Return ResourceManager.GetString("System_components_It_s_not_rec", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to System (hidden) Components.
        '''</summary>
        Friend ReadOnly Property System_hidden_Components() As String
            Get
                Return ResourceManager.GetString("System_hidden_Components", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to System Restore.
        '''</summary>
        Friend ReadOnly Property System_Restore() As String
            Get
                Return ResourceManager.GetString("System_Restore", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Target.
        '''</summary>
        Friend ReadOnly Property Target() As String
            Get
                Return ResourceManager.GetString("Target", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Telephone.
        '''</summary>
        Friend ReadOnly Property Telephone() As String
            Get
                Return ResourceManager.GetString("Telephone", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to The {0} drive should have at least {1} of free space available..
        '''</summary>
        Friend ReadOnly Property The0DriveShouldHaveAtLeast1OfFreeSpaceAvailable() As String
            Get
                Return ResourceManager.GetString("The0DriveShouldHaveAtLeast1OfFreeSpaceAvailable", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Theme.
        '''</summary>
        Friend ReadOnly Property Theme() As String
            Get
                Return ResourceManager.GetString("Theme", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Theme Colors.
        '''</summary>
        Friend ReadOnly Property Theme_Colors() As String
            Get
                Return ResourceManager.GetString("Theme_Colors", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Metro.
        '''</summary>
        Friend ReadOnly Property Theme_Metro() As String
            Get
                Return ResourceManager.GetString("Theme_Metro", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Modern.
        '''</summary>
        Friend ReadOnly Property Theme_Modern() As String
            Get
                Return ResourceManager.GetString("Theme_Modern", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Office 2010.
        '''</summary>
        Friend ReadOnly Property Theme_Office() As String
            Get
                Return ResourceManager.GetString("Theme_Office", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Office 2007.
        '''</summary>
        Friend ReadOnly Property Theme_Office2007() As String
            Get
                Return ResourceManager.GetString("Theme_Office2007", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Visual Studio.
        '''</summary>
        Friend ReadOnly Property Theme_Studio() As String
            Get
                Return ResourceManager.GetString("Theme_Studio", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to The operation completed successfully..
        '''</summary>
        Friend ReadOnly Property TheOperationCompletedSucessfully() As String
            Get
                Return ResourceManager.GetString("TheOperationCompletedSucessfully", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to The operation failed..
        '''</summary>
        Friend ReadOnly Property TheOperationFailed() As String
            Get
                Return ResourceManager.GetString("TheOperationFailed", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to This action will clean up the remaining traces of {0}..
        '''</summary>
        Friend ReadOnly Property This_action_will_cleanup() As String
            Get
                Return ResourceManager.GetString("This_action_will_cleanup", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to This action will force uninstall {0}..
        '''</summary>
        Friend ReadOnly Property This_action_will_force_uninsta() As String
            Get
                Return ResourceManager.GetString("This_action_will_force_uninsta", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to This application already exists in the list..
        '''</summary>
        Friend ReadOnly Property This_application_already_exist() As String
            Get
                Return ResourceManager.GetString("This_application_already_exist", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to This item cannot be added to the list..
        '''</summary>
        Friend ReadOnly Property This_item_cannot_be_added_to_t() As String
            Get
                Return ResourceManager.GetString("This_item_cannot_be_added_to_t", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to This item is already in the list..
        '''</summary>
        Friend ReadOnly Property This_item_is_already_in_the_li() As String
            Get
                Return ResourceManager.GetString("This_item_is_already_in_the_li", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to This path does not exist. Would you like to select another one?.
        '''</summary>
        Friend ReadOnly Property This_path_does_not_exists_Woul() As String
            Get
                Return ResourceManager.GetString("This_path_does_not_exists_Woul", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to This path is not correct..
        '''</summary>
        Friend ReadOnly Property This_path_is_not_correct() As String
            Get
                Return ResourceManager.GetString("This_path_is_not_correct", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to This window allows you to manage the items that are excluded from the scan..
        '''</summary>
        Friend ReadOnly Property This_window_allows_you_to_mana() As String
            Get
                Return ResourceManager.GetString("This_window_allows_you_to_mana", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to This window allows you to move the application to another folder or drive..
        '''</summary>
        Friend ReadOnly Property ThisWindowAllowsYouToMoveTheApplication() As String
            Get
                Return ResourceManager.GetString("ThisWindowAllowsYouToMoveTheApplication", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Time elapsed.
        '''</summary>
        Friend ReadOnly Property Time_elapsed() As String
            Get
                Return ResourceManager.GetString("Time_elapsed", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Tools.
        '''</summary>
        Friend ReadOnly Property Tools() As String
            Get
                Return ResourceManager.GetString("Tools", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property tools_delete_128_72() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("tools_delete_128_72", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Translated by.
        '''</summary>
        Friend ReadOnly Property Translated_by() As String
            Get
                Return ResourceManager.GetString("Translated_by", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Tree View.
        '''</summary>
        Friend ReadOnly Property Tree_View() As String
            Get
                Return ResourceManager.GetString("Tree_View", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property trial_unlock_128_72() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("trial_unlock_128_72", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Trial Version.
        '''</summary>
        Friend ReadOnly Property Trial_Version() As String
            Get
                Return ResourceManager.GetString("Trial_Version", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Type.
        '''</summary>
        Friend ReadOnly Property Type() As String
            Get
                Return ResourceManager.GetString("Type", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Unable to create a restore point..
        '''</summary>
        Friend ReadOnly Property Unable_to_create_Restore_Point() As String
            Get
                Return ResourceManager.GetString("Unable_to_create_Restore_Point", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Unable to load the snapshot..
        '''</summary>
        Friend ReadOnly Property Unable_to_load_snapshot() As String
            Get
                Return ResourceManager.GetString("Unable_to_load_snapshot", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Unable to monitor the application's uninstaller..
        '''</summary>
        Friend ReadOnly Property Unable_to_monitor_aplication_s() As String
            Get
                Return ResourceManager.GetString("Unable_to_monitor_aplication_s", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Unfortunately AlteRix could not find this application..
        '''</summary>
        Friend ReadOnly Property Unfortunately_Smarty_Uninstall() As String
            Get
                Return ResourceManager.GetString("Unfortunately_Smarty_Uninstall", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to The uninstaller can not be started..
        '''</summary>
        Friend ReadOnly Property Uninstal_can_not_be_started() As String
            Get
                Return ResourceManager.GetString("Uninstal_can_not_be_started", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Uninstall.
        '''</summary>
        Friend ReadOnly Property Uninstall() As String
            Get
                Return ResourceManager.GetString("Uninstall", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Uninstall Command.
        '''</summary>
        Friend ReadOnly Property Uninstall_Command() As String
            Get
                Return ResourceManager.GetString("Uninstall_Command", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Uninstall with AlteRix.
        '''</summary>
        Friend ReadOnly Property Uninstall_with_Smarty_Uninstal() As String
            Get
                Return ResourceManager.GetString("Uninstall_with_Smarty_Uninstal", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Uninstall Date.
        '''</summary>
        Friend ReadOnly Property UninstallDate() As String
            Get
                Return ResourceManager.GetString("UninstallDate", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Uninstall History.
        '''</summary>
        Friend ReadOnly Property UninstallHistory() As String
            Get
                Return ResourceManager.GetString("UninstallHistory", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Update.
        '''</summary>
        Friend ReadOnly Property Update() As String
            Get
                Return ResourceManager.GetString("Update", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to The update file is corrupted..
        '''</summary>
        Friend ReadOnly Property Update_file_is_corrupted() As String
            Get
                Return ResourceManager.GetString("Update_file_is_corrupted", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to The update file was not found..
        '''</summary>
        Friend ReadOnly Property Update_file_was_not_found() As String
            Get
                Return ResourceManager.GetString("Update_file_was_not_found", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to The update install was cancelled..
        '''</summary>
        Friend ReadOnly Property Update_install_cancelled() As String
            Get
                Return ResourceManager.GetString("Update_install_cancelled", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Use Recycle Bin.
        '''</summary>
        Friend ReadOnly Property Use_Recycle_Bin() As String
            Get
                Return ResourceManager.GetString("Use_Recycle_Bin", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Useful Links.
        '''</summary>
        Friend ReadOnly Property Useful_Links() As String
            Get
                Return ResourceManager.GetString("Useful_Links", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Value.
        '''</summary>
        Friend ReadOnly Property Value() As String
            Get
                Return ResourceManager.GetString("Value", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Version.
        '''</summary>
        Friend ReadOnly Property Version() As String
            Get
                Return ResourceManager.GetString("Version", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to View.
        '''</summary>
        Friend ReadOnly Property View() As String
            Get
                Return ResourceManager.GetString("View", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property view_icons_128_72() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("view_icons_128_72", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property view_list_128_72() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("view_list_128_72", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Waiting for the regular uninstaller to finish....
        '''</summary>
        Friend ReadOnly Property Waiting_for_the_regular_uninst() As String
            Get
                Return ResourceManager.GetString("Waiting_for_the_regular_uninst", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Warning! You are about to force uninstall the selected application. Only do this when its own uninstaller fails..
        '''</summary>
        Friend ReadOnly Property Warning_You_are_about_to_Force() As String
            Get
                Return ResourceManager.GetString("Warning_You_are_about_to_Force", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Web site.
        '''</summary>
        Friend ReadOnly Property Web_site() As String
            Get
                Return ResourceManager.GetString("Web_site", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Welcome to AlteRix Snapshot. Click OK to create a pre-install snapshot..
        '''</summary>
        Friend ReadOnly Property Welcome_to_Smarty_Snapshot_Cli() As String
            Get
                Return ResourceManager.GetString("Welcome_to_Smarty_Snapshot_Cli", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Windows Updates.
        '''</summary>
        Friend ReadOnly Property Windows_Updates() As String
            Get
                Return ResourceManager.GetString("Windows_Updates", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to 15.
        '''</summary>
        Friend ReadOnly Property WordWrapChars() As String
            Get
                Return ResourceManager.GetString("WordWrapChars", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Would you like to continue?.
        '''</summary>
        Friend ReadOnly Property Would_you_like_to_continue() As String
            Get
                Return ResourceManager.GetString("Would_you_like_to_continue", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Would you like to delete this entry?.
        '''</summary>
        Friend ReadOnly Property Would_you_like_to_delete_this_() As String
            Get
                Return ResourceManager.GetString("Would_you_like_to_delete_this_", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Would you like to reset the file exclusions to defaults?.
        '''</summary>
        Friend ReadOnly Property Would_you_like_to_reset_file_e() As String
            Get
                Return ResourceManager.GetString("Would_you_like_to_reset_file_e", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Would you like to reset the registry exclusions to defaults?.
        '''</summary>
        Friend ReadOnly Property Would_you_like_to_reset_regist() As String
            Get
                Return ResourceManager.GetString("Would_you_like_to_reset_regist", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Would you like to save the snapshot?.
        '''</summary>
        Friend ReadOnly Property Would_you_like_to_save_the_Sna() As String
            Get
                Return ResourceManager.GetString("Would_you_like_to_save_the_Sna", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Would you like to stop the clean-up?.
        '''</summary>
        Friend ReadOnly Property Would_you_like_to_stop_the_cle() As String
            Get
                Return ResourceManager.GetString("Would_you_like_to_stop_the_cle", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Would you like to uninstall it?.
        '''</summary>
        Friend ReadOnly Property Would_you_like_to_uninstall_it() As String
            Get
                Return ResourceManager.GetString("Would_you_like_to_uninstall_it", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Would you like to uninstall the selected applications?.
        '''</summary>
        Friend ReadOnly Property Would_you_like_to_uninstall_selected() As String
            Get
                Return ResourceManager.GetString("Would_you_like_to_uninstall_selected", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Would you like to remove a junction point?.
        '''</summary>
        Friend ReadOnly Property WouldYouLikeToRemoveAJunctionPoint() As String
            Get
                Return ResourceManager.GetString("WouldYouLikeToRemoveAJunctionPoint", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Yes.
        '''</summary>
        Friend ReadOnly Property Yes() As String
            Get
                Return ResourceManager.GetString("Yes", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to You can't select more than {0} applications..
        '''</summary>
        Friend ReadOnly Property You_can_t_select_more_than_0_a() As String
            Get
                Return ResourceManager.GetString("You_can_t_select_more_than_0_a", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to You have incomplete uninstallations..
        '''</summary>
        Friend ReadOnly Property You_have_incomplete_uninstalla() As String
            Get
                Return ResourceManager.GetString("You_have_incomplete_uninstalla", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Your license has expired. You can order a new one online. Click {0} to continue..
        '''</summary>
        Friend ReadOnly Property Your_license_has_expired_You_c() As String
            Get
                Return ResourceManager.GetString("Your_license_has_expired_You_c", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Download failed.
        '''</summary>
        Friend ReadOnly Property Download_failed() As String
            Get
                Return ResourceManager.GetString("Download_failed", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Downloading update...
        '''</summary>
        Friend ReadOnly Property Downloading_update() As String
            Get
                Return ResourceManager.GetString("Downloading_update", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Error installing update.
        '''</summary>
        Friend ReadOnly Property Error_installing_update() As String
            Get
                Return ResourceManager.GetString("Error_installing_update", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Installing update...
        '''</summary>
        Friend ReadOnly Property Installing_update() As String
            Get
                Return ResourceManager.GetString("Installing_update", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Note: for the update to version {0}, the program will close and restart.
        '''</summary>
        Friend ReadOnly Property Note_For_the_update_to_version() As String
            Get
                Return ResourceManager.GetString("Note_For_the_update_to_version", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Unable to check for update.
        '''</summary>
        Friend ReadOnly Property Unable_to_check_for_update() As String
            Get
                Return ResourceManager.GetString("Unable_to_check_for_update", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Update downloaded successfully.
        '''</summary>
        Friend ReadOnly Property Update_downloaded_successfully() As String
            Get
                Return ResourceManager.GetString("Update_downloaded_successfully", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Update installed successfully.
        '''</summary>
        Friend ReadOnly Property Update_installed_successfully() As String
            Get
                Return ResourceManager.GetString("Update_installed_successfully", resourceCulture)
            End Get
        End Property
    End Module
End Namespace
