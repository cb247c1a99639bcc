Imports Ralvaria.Models

''' <summary>
''' The custom-field area of the OnGuard settings dialog: one row per local custom field (a UDF of
''' the users, or a field of the table) with the OnGuard field that fills it and, for UDFs, whether
''' the OnGuard value is mapped (converted from its list ID to its text).
''' </summary>
Public Class ctlOnguardCustomFields
    Inherits UserControl

    Private ReadOnly m_pnl As New TableLayoutPanel With {.Dock = DockStyle.Fill, .AutoScroll = True, .ColumnCount = 3}
    Private ReadOnly m_dictSources As New Dictionary(Of String, ComboBox)
    Private ReadOnly m_dictMapping As New Dictionary(Of String, CheckBox)

    Public Sub New()
        Controls.Add(m_pnl)
    End Sub

    ''' <summary>
    ''' Shows the custom fields of sTable with the OnGuard fields of htFields (local field → OnGuard
    ''' field): the UDFs of lstUdfs (keyed by UDF id), else lstLocalFields, else the columns of sTable
    ''' (in the program's database) and any other field htFields holds. lstSourceFields, when given,
    ''' are offered as OnGuard fields.
    ''' </summary>
    Public Sub LoadDictionaryOfCustomFieldsGeneric(htFields As Hashtable, sTable As String, lstSourceFields As List(Of String), lstLocalFields As List(Of String), lstUdfs As List(Of UDFData))
        m_pnl.Controls.Clear()
        m_dictSources.Clear()
        m_dictMapping.Clear()
        If htFields Is Nothing Then htFields = New Hashtable
        Dim lstRows As New List(Of KeyValuePair(Of String, String))
        If lstUdfs IsNot Nothing Then
            lstRows.AddRange(lstUdfs.Select(Function(u) New KeyValuePair(Of String, String)(CStr(u.id), u.name)))
        ElseIf lstLocalFields IsNot Nothing Then
            lstRows.AddRange(lstLocalFields.Select(Function(s) New KeyValuePair(Of String, String)(s, s)))
        Else
            lstRows.AddRange(Ralvaria.DatabaseSync.modDatabase.GetTableFieldsList(sTable).Union(htFields.Keys.Cast(Of Object)().Select(Function(k) CStr(k))).Select(Function(k) New KeyValuePair(Of String, String)(k, k)))
        End If
        For Each kv In lstRows
            Dim cbo As New ComboBox With {.Name = "cboSource_" & kv.Key, .Width = 200, .Text = CStr(htFields(kv.Key))}
            If lstSourceFields IsNot Nothing Then cbo.Items.AddRange(lstSourceFields.ToArray())
            m_pnl.Controls.Add(New Label With {.Text = kv.Value, .AutoSize = True})
            m_pnl.Controls.Add(cbo)
            m_dictSources(kv.Key) = cbo
            If lstUdfs IsNot Nothing Then
                Dim chk As New CheckBox With {.Name = "chkMapping_" & kv.Key, .Text = "Map value", .AutoSize = True}
                m_pnl.Controls.Add(chk)
                m_dictMapping(kv.Key) = chk
            Else
                m_pnl.Controls.Add(New Label)
            End If
        Next
    End Sub

    ''' <summary>Ticks the value mapping of the custom fields whose keys are in hsEnabled.</summary>
    Public Sub LoadCustomFieldMappingCheckbox(hsEnabled As HashSet(Of String))
        For Each kv In m_dictMapping
            kv.Value.Checked = hsEnabled.Contains(kv.Key)
        Next
    End Sub

    ''' <summary>The mapped custom fields (local field → OnGuard field); hsMappingEnabled, when given, gets the keys whose value mapping is ticked.</summary>
    Public Function GetDictionaryOfCustomFields(ByRef hsMappingEnabled As HashSet(Of String)) As Hashtable
        Dim ht As New Hashtable
        For Each kv In m_dictSources
            If kv.Value.Text.Trim() <> "" Then ht(kv.Key) = kv.Value.Text.Trim()
        Next
        If hsMappingEnabled IsNot Nothing Then
            For Each kv In m_dictMapping.Where(Function(x) x.Value.Checked)
                hsMappingEnabled.Add(kv.Key)
            Next
        End If
        Return ht
    End Function
End Class
