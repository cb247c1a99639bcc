Imports Ralvaria.Forms
Imports Ralvaria.Models
Imports Ralvaria.Utilities
Imports Ralvaria.Utilities.LogHelper
Imports Newtonsoft.Json
Imports System.Data.SqlClient
Imports System.Net.Security
Imports System.Security.Cryptography.X509Certificates

Partial Public Class frmOnGuardDataSetup
    Inherits System.Windows.Forms.Form

    Public Sub New()
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' Hands the connection, manager and options to the form, shows it modally and returns its
    ''' result. The caller's htOptions is replaced with m_htOptions whether the dialog was accepted
    ''' or cancelled.
    ''' </summary>
    Public Function ShowOnGuardDataSetup(db As cDb, thisDM As OnGuardDataManager, ByRef htOptions As Hashtable) As DialogResult
        ' Set the result of the formdialog to Nothing on startup
        Dim result As New DialogResult
        ' These fields are set before ShowDialog, which blocks until the form closes, so they hold
        ' the caller's values for the whole time the dialog is open.
        m_dbConn = db
        _testConnect = thisDM
        m_htOptions = htOptions
        result = Me.ShowDialog
        ' Send the new options back to the main app
        htOptions = m_htOptions
        ' Since htOptions is handed back either way, callers can use this result to tell OK from
        ' Cancel.
        Return result
    End Function

    Dim htCustomFields As New Hashtable
    Dim htCustomBadgeFields As New Hashtable
    Dim lstCustomFieldMappingEnabled As New HashSet(Of String)

End Class
