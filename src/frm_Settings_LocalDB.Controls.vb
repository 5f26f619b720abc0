Imports Atlas.Connector
Imports Thebe.DbConnection.LocalDb
Imports System.Data.OleDb

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class frm_Settings_LocalDB
    Inherits System.Windows.Forms.Form

    'Wird vom Windows Form-Designer benötigt.
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' Declared WithEvents so that any handler using a Handles clause on these controls is attached
    ''' and detached automatically whenever the field is assigned. A control created or swapped
    ''' without going through its field gets no such handlers.
    ''' </summary>
    Friend WithEvents tc_Settings As TabControl
    ''' <summary>
    ''' Like every reference-type field here, this one is Nothing until something assigns it, so any
    ''' code that reads the controls before they are created fails with a NullReferenceException.
    ''' </summary>
    Friend WithEvents tp_ConnectionData As TabPage
    Friend WithEvents tp_FileServerConnection As TabPage
    Friend WithEvents gb_FileServerConnection As GroupBox
    Friend WithEvents lbl_FileServer_OverwriteMode As Label
    Friend WithEvents cb_FileServer_OverwriteMode As ComboBox
    Friend WithEvents lbl_FileServer_FtpMode As Label
    Friend WithEvents cb_FileServer_FtpMode As ComboBox
    Friend WithEvents lbl_FileServer_FtpSecure As Label
    Friend WithEvents cb_FileServer_FtpSecure As ComboBox
    Friend WithEvents tb_FileServer_RootDirectory As TextBox
    Friend WithEvents lbl_FileServer_RootDirectory As Label
    Friend WithEvents lbl_FileServer_Protocol As Label
    Friend WithEvents tb_FileServer_Password As TextBox
    Friend WithEvents lbl_FileServer_Password As Label
    Friend WithEvents tb_FileServer_UserName As TextBox
    Friend WithEvents lbl_FileServer_UserName As Label
    ''' <summary>
    ''' A TextBox only ever yields a String, so any numeric port must be parsed by the code that
    ''' reads it, and empty or non-numeric text reaches that code unchanged.
    ''' </summary>
    Friend WithEvents tb_FileServer_PortNumber As TextBox
    Friend WithEvents tb_FileServer_HostName As TextBox
    Friend WithEvents cb_FileServer_Protocol As ComboBox
    ''' <summary>
    ''' This one label is declared for both the host-name and the port text boxes above, and no
    ''' label field of its own exists for the port.
    ''' </summary>
    Friend WithEvents lbl_FileServer_HostNamePort As Label
    Friend WithEvents gb_SelectConfiguration As GroupBox
    ''' <summary>
    ''' Status is shown only through an image, so whatever reports the connection state must set the
    ''' image for each outcome it wants visible.
    ''' </summary>
    Friend WithEvents pb_ConnectionStatus As PictureBox
    ''' <summary>
    ''' While nothing is selected, a ComboBox reports SelectedIndex -1 and SelectedItem Nothing,
    ''' which readers of this box must expect when no configuration exists yet.
    ''' </summary>
    Friend WithEvents cb_Settings As ComboBox
    Friend WithEvents lbl_Settings As Label
    Friend WithEvents gb_ConnectionData As GroupBox
    Friend WithEvents cb_DatabaseType As ComboBox
    Friend WithEvents btn_SelectDatabaseFile As Button
    Friend WithEvents lbl_DatabaseType As Label
    ''' <summary>
    ''' This label also serves both tb_HostName and tb_PortNumber, so the connection-data port has
    ''' no label field of its own.
    ''' </summary>
    Friend WithEvents lbl_HostNamePortNumber As Label
    Friend WithEvents tb_HostName As TextBox
    Friend WithEvents tb_LoginPassword As TextBox
    Friend WithEvents lbl_InitialDatabase As Label
    Friend WithEvents lbl_LoginPassword As Label
    Friend WithEvents tb_InitialDatabase As TextBox
    Friend WithEvents tb_Login As TextBox
    ''' <summary>
    ''' Its Text is a String like every TextBox value, so a port is parsed wherever it is read, and
    ''' empty input must be handled there.
    ''' </summary>
    Friend WithEvents tb_PortNumber As TextBox
    Friend WithEvents lbl_Login As Label
    ''' <summary>
    ''' Each button below raises its own Click event, and a handler is attached to it only through a
    ''' Handles clause naming that button's field.
    ''' </summary>
    Friend WithEvents ts_Main As ToolStrip
    Friend WithEvents tsb_Save As ToolStripButton
    Friend WithEvents tsb_AddNew As ToolStripButton
    Friend WithEvents tsb_Copy As ToolStripButton
    Friend WithEvents tsb_Delete As ToolStripButton
    Friend WithEvents tb_Description As TextBox
    Friend WithEvents lbl_Description As Label
    ''' <summary>
    ''' The website file-server page repeats every field of the first file-server group, with a
    ''' _Website suffix on the same name. A field added to one group has no counterpart in the other
    ''' unless it is added there as well.
    ''' </summary>
    Friend WithEvents tp_FileServer_Website As TabPage
    Friend WithEvents tp_Programm As TabPage
    Friend WithEvents gb_Sort As GroupBox
    ''' <summary>
    ''' Like the other ComboBoxes, this one reports SelectedIndex -1 when empty, so code reading the
    ''' chosen sort must handle that case.
    ''' </summary>
    Friend WithEvents cb_Sortierung_Mittel As ComboBox
    Friend WithEvents lbl_Sortierung_Mittel As Label
    Friend WithEvents cb_Sortierung_Duenger As ComboBox
    Friend WithEvents lbl_Sortierung_Duenger As Label
    Friend WithEvents tp_EMail As TabPage
    Friend WithEvents gb_EMail As GroupBox
    Friend WithEvents tb_EMailReplyTo As TextBox
    Friend WithEvents lbl_EMailReplyTo As Label
    Friend WithEvents tb_EMailAdresse As TextBox
    Friend WithEvents lbl_EMailAdresse As Label
    Friend WithEvents tb_EMailSenderName As TextBox
    Friend WithEvents tb_EMailPassword As TextBox
    Friend WithEvents lbl_EMailPassword As Label
    Friend WithEvents lbl_EMailSenderName As Label
    Friend WithEvents tb_EMailLogin As TextBox
    Friend WithEvents btn_EMailConnectTest As Button
    ''' <summary>
    ''' No label field is declared for the SMTP port, unlike most inputs on this page.
    ''' </summary>
    Friend WithEvents tb_EMailSmtpPort As TextBox
    Friend WithEvents lbl_EMailSmtpServer As Label
    Friend WithEvents tb_EMailSmtpServer As TextBox
    ''' <summary>
    ''' Checked is a Boolean, but CheckState can also be Indeterminate if the box is set to
    ''' three-state, so the state should be read with that in mind.
    ''' </summary>
    Friend WithEvents cbox_EMailSmtpAuth As CheckBox
    Friend WithEvents lbl_EMailLogin As Label
    Friend WithEvents gb_FileServer_Website As GroupBox
    Friend WithEvents lbl_FileServer_OverwriteMode_Website As Label
    Friend WithEvents cb_FileServer_OverwriteMode_Website As ComboBox
    Friend WithEvents lbl_FileServer_FtpMode_Website As Label
    Friend WithEvents cb_FileServer_FtpMode_Website As ComboBox
    Friend WithEvents lbl_FileServer_FtpSecure_Website As Label
    Friend WithEvents cb_FileServer_FtpSecure_Website As ComboBox
    Friend WithEvents tb_FileServer_RootDirectory_Website As TextBox
    Friend WithEvents lbl_FileServer_RootDirectory_Website As Label
    Friend WithEvents lbl_FileServer_Protocol_Website As Label
    Friend WithEvents tb_FileServer_Password_Website As TextBox
    Friend WithEvents lbl_FileServer_Password_Website As Label
    Friend WithEvents tb_FileServer_UserName_Website As TextBox
    Friend WithEvents lbl_FileServer_UserName_Website As Label
    Friend WithEvents tb_FileServer_PortNumber_Website As TextBox
    Friend WithEvents tb_FileServer_HostName_Website As TextBox
    Friend WithEvents cb_FileServer_Protocol_Website As ComboBox
    ''' <summary>
    ''' The name breaks the suffix pattern, since the matching label in the first group is
    ''' lbl_FileServer_HostNamePort, so searching for HostNamePort_Website finds nothing.
    ''' </summary>
    Friend WithEvents lbl_FileServer_HostName_Website As Label
    Friend WithEvents tss_1 As ToolStripSeparator
    ''' <summary>
    ''' A ToolStripLabel only holds text, so any identifier shown here is a String and must be
    ''' converted wherever it is used as a number.
    ''' </summary>
    Friend WithEvents tsl_SettingsID As ToolStripLabel

End Class
