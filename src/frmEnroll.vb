' Holds the designer-side declarations for an enrollment docking window that plugs into a docking
' host through IUserDockInterface. It declares the form's controls, the grid columns and the
' form-level state. It also disposes designer components when the window closes. An AForge video
' capture device is kept here next to a picture box named for video preview.
Imports XPressEntry
Imports XPressEntryForms
Imports Telaeris.Models
Imports Telaeris.Utilities
Imports System.Drawing.Drawing2D
Imports AForge.Video.DirectShow
Imports AForge.Video

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class frmEnroll
    Inherits WeifenLuo.WinFormsUI.Docking.DockContent
    Implements IUserDockInterface

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The Finally block makes the base DockContent dispose run even if disposing the component
        ' container throws.
        Try
            ' When disposing is False the call comes from the finalizer, so managed components
            ' must not be touched. The container is Nothing when the designer created no
            ' non-visual components.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents txtEmployeeNo As TextBox
    Friend WithEvents Label6 As Label
    Friend WithEvents cboCompany As ComboBox
    Friend WithEvents txtAddressContd As TextBox
    Friend WithEvents txtPhoneCell As TextBox
    Friend WithEvents Label23 As Label
    Friend WithEvents Label24 As Label
    Friend WithEvents txtPhone As TextBox
    Friend WithEvents Label25 As Label
    Friend WithEvents Label26 As Label
    Friend WithEvents txtAddress As TextBox
    Friend WithEvents txtAddressState As TextBox
    Friend WithEvents Label88 As Label
    Friend WithEvents txtAddressZip As TextBox
    Friend WithEvents Label89 As Label
    Friend WithEvents Label90 As Label
    Friend WithEvents txtAddressCity As TextBox
    ''' <summary>
    ''' The pnlClone panels and their child controls are declared here next to flpUDF, and other
    ''' parts of this partial class can reach them through these Friend fields.
    ''' </summary>
    Friend WithEvents flpUDF As FlowLayoutPanel
    Friend WithEvents pnlCloneTextBox As Panel
    Friend WithEvents lblTextBoxClone As Label
    Friend WithEvents txtUDFValue As TextBox
    Friend WithEvents pnlCloneCheckBox As Panel
    Friend WithEvents chkClone As CheckBox
    Friend WithEvents clbZones As CheckedListBox
    Friend WithEvents Label8 As Label
    Friend WithEvents btnAddCompany As Button
    Friend WithEvents pnlCloneDTP As Panel
    Friend WithEvents Label9 As Label
    Friend WithEvents TextBox1 As TextBox
    Friend WithEvents monthCalUserUDF As MonthCalendar
    Friend WithEvents DataGridViewTextBoxColumn1 As DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn2 As DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn3 As DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn4 As DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn5 As DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn6 As DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn7 As DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn8 As DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewComboBoxColumn1 As DataGridViewComboBoxColumn
    Friend WithEvents cmsClearPrintSettings As ContextMenuStrip
    Friend WithEvents ClearPrintSettingsToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents SetPrinterSettingsToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents lblErrUserProfile As Label
    Friend WithEvents picVideoPreview As PictureBox
    Friend WithEvents SetUpCameraToolStripMenuItem As ToolStripMenuItem
    ''' <summary>
    ''' WithEvents on these grid columns lets Handles clauses elsewhere in the class attach to their
    ''' events. Assigning a new column to a field moves the handlers to the new instance.
    ''' </summary>
    Friend WithEvents colExternalID As DataGridViewTextBoxColumn
    Friend WithEvents colRowId As DataGridViewTextBoxColumn
    Friend WithEvents colBadges As DataGridViewTextBoxColumn
    Friend WithEvents colBDF1 As DataGridViewTextBoxColumn
    Friend WithEvents colBDF2 As DataGridViewTextBoxColumn
    Friend WithEvents colBDF3 As DataGridViewTextBoxColumn
    Friend WithEvents colActivatedDate As DataGridViewTextBoxColumn
    Friend WithEvents colExpiredDate As DataGridViewTextBoxColumn
    Friend WithEvents colInvalid As DataGridViewTextBoxColumn
    Friend WithEvents colBattery As DataGridViewTextBoxColumn
    Friend WithEvents colFacilityCode As DataGridViewTextBoxColumn
    Friend WithEvents colBadgeType As DataGridViewComboBoxColumn
    Friend WithEvents txtUDFStatus As TextBox
    Friend WithEvents lblUDFStatus As Label

    ''' <summary>
    ''' Nothing in this declaration sets these fields, so each starts as Nothing. Any code that
    ''' reads one before it is assigned elsewhere must check for Nothing.
    ''' </summary>
    Private m_SelectedUserData As UserData
    Private m_Settings As cSettingsVariables
    Private m_lstUDFs As List(Of UDFData)
    Private m_lstUserProfiles As List(Of BaseData)
    Private m_lstCompanies As List(Of BaseData)
    Private m_lstAccessGroups As List(Of BaseData)
    Private m_picture As PictureData
    Private m_selectedUserProfileData As UserProfileData

    ''' <summary>
    ''' Rectangle is a structure, so these start as an empty 0,0,0,0 rectangle rather than Nothing,
    ''' and callers cannot test them against Nothing.
    ''' </summary>
    Private m_picEmpRect As Rectangle
    Private m_picFp1Rect As Rectangle
    Private m_picFp2Rect As Rectangle

    ''' <summary>
    ''' Because these events are Private, outside code can subscribe only through an
    ''' IUserDockInterface reference. Only this class can raise them with RaiseEvent.
    ''' </summary>
    Private Event UserAdded As IUserDockInterface.UserAddedEventHandler Implements IUserDockInterface.UserAdded
    Private Event UserUpdated As IUserDockInterface.UserUpdatedEventHandler Implements IUserDockInterface.UserUpdated
    Private Event UserDeleted As IUserDockInterface.UserDeletedEventHandler Implements IUserDockInterface.UserDeleted
    Private Event ReloadUserList As IUserDockInterface.ReloadUserListEventHandler Implements IUserDockInterface.ReloadUserList
    Private Event RecordDirty As IUserDockInterface.RecordIsDirtyEventHandler Implements IUserDockInterface.RecordIsDirty

    ''' <summary>
    ''' The capture device stays Nothing until one is created. AForge raises its frame events on its
    ''' own worker thread, so a handler that touches form controls must marshal back to the UI
    ''' thread.
    ''' </summary>
    Private videoSource As VideoCaptureDevice
    Private m_sender As Object

End Class
