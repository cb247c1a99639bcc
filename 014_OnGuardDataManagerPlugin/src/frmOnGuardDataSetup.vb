' Declares the controls and private state of a Windows Forms setup dialog. The controls group
' settings for custom badge fields, record deletion, a timeout, badge exclusion, subscriptions,
' vehicle mapping from badge types and user gender mapping. Alongside them sit an options
' hashtable, a database handle, default constants and three integer lists, which the class's
' members share.
Imports System.Windows.Forms
Imports Ralvaria.Forms
Imports Ralvaria.Models
Imports Ralvaria.Models.DataManagerMapping
Imports Ralvaria.Utilities

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class frmOnGuardDataSetup
    Inherits System.Windows.Forms.Form

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' Declaring controls WithEvents lets methods with Handles clauses receive their events, and
    ''' assigning a new instance to one of these fields moves those handlers to it.
    ''' </summary>
    Friend WithEvents tabBadgeCustomFIelds As TabPage
    Friend WithEvents ctlOnguardCustomBadgeFields As ctlOnguardCustomFields
    Friend WithEvents chkDeleteRecords As CheckBox
    ''' <summary>
    ''' A NumericUpDown exposes its Value as Decimal, so storing the timeout as an Integer needs a
    ''' conversion.
    ''' </summary>
    Friend WithEvents nudTimeout As NumericUpDown
    Friend WithEvents lblTimeout As Label
    Friend WithEvents chkExcludeSelectedBadges As CheckBox
    Friend WithEvents groupOASubscription As GroupBox
    Friend WithEvents btnCheckSubscriptions As Button
    Friend WithEvents lblSubName As Label
    Friend WithEvents txtSubName As TextBox
    Friend WithEvents btnDeleteSubscription As Button
    Friend WithEvents grbVehicles As GroupBox
    Friend WithEvents txtVehicleType As TextBox
    Friend WithEvents Label28 As Label
    Friend WithEvents txtVehicleID As TextBox
    Friend WithEvents Label27 As Label
    Friend WithEvents txtVehicleLicPlate As TextBox
    Friend WithEvents Label26 As Label
    Friend WithEvents clbVehicleBadgeTypes As CheckedListBox
    Friend WithEvents txtVehicleCompanyName As TextBox
    Friend WithEvents Label29 As Label
    ''' <summary>
    ''' Despite its prefix, this field is a GroupBox that holds the gender field name and the male
    ''' and female value boxes, not a combo box.
    ''' </summary>
    Friend WithEvents cboUserGenderFields As GroupBox
    Friend WithEvents Label30 As Label
    Friend WithEvents Label31 As Label
    Friend WithEvents txtUserGenderFieldMale As TextBox
    Friend WithEvents txtUserGenderFieldFemale As TextBox
    Friend WithEvents txtUserGenderField As TextBox
    Friend WithEvents Label7 As Label
    Friend WithEvents chkEnableUserGenderSync As CheckBox
    Friend WithEvents chkEnableVehiclesFromBadgeTypes As CheckBox
    Friend WithEvents chkSoftAPBEvents As CheckBox

    ' This is a newer version of the OnGuardDBSetup files, but uses WMI rather than direct DB access
    '  This solution DOES change the interface (setup screens) 
    Private m_htOptions As Hashtable
    Private m_dbConn As cDb

    Private Const DEFAULT_NAME As String = ""
    ''' <summary>
    ''' Visual Basic string literals have no escape sequences, so this value contains a single
    ''' backslash.
    ''' </summary>
    Private Const DEFAULT_NAMESPACE As String = "root\onguard"

    Private Const DEFAULT_DONWLOAD_ACTIVITY_TIMER As Integer = 16
    Private Const DEFAULT_THREAD_COUNT As Integer = 5
    Private Const DEFAULT_PAGE_SIZE As Integer = 100

    Private Const DEFAULT_COMPANIES_LIST As String = "Department"
    Private Const DEFAULT_COMPANIES_REFERENCE As String = "DEPT"
    Private m_lstSegments As List(Of Integer)
    Private m_lstBadgeTypes As List(Of Integer)
    Private m_lstVehicleTypes As List(Of Integer)
    Private _testConnect As OnGuardDataManager ' used to test connection
    Private m_openAccess As cOpenAccess


End Class
