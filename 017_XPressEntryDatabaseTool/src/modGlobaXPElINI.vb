Imports System.IO

''' <summary>
''' The global INI of the XPressEntry programs in a folder (normally
''' CommonApplicationData\Ralvaria\XPressEntry\): "name=value" lines, e.g. the database location
''' ConnectionString and ConnectionType that the server, the tool and the installer read.
''' </summary>
Public Module modGlobaXPElINI
    Public Const GLOBAL_INI_FILE_NAME As String = "XPressEntryGlobal.ini"

    ''' <summary>The INI's values by name; empty when the file does not exist yet, Nothing with sErr set when it cannot be read.</summary>
    Public Function LoadGlobalINIValuesIntoHT(ByRef sErr As String, sFolder As String) As Hashtable
        Dim ht As New Hashtable(StringComparer.OrdinalIgnoreCase)
        Dim sFile = Path.Combine(sFolder, GLOBAL_INI_FILE_NAME)
        If Not File.Exists(sFile) Then Return ht
        Try
            For Each sLine In File.ReadAllLines(sFile)
                Dim i = sLine.IndexOf("="c)
                If i > 0 Then ht(sLine.Substring(0, i).Trim()) = sLine.Substring(i + 1)
            Next
        Catch ex As Exception
            sErr = ex.Message
            Return Nothing
        End Try
        Return ht
    End Function

    ''' <summary>Writes the values of ht as the INI, replacing the file; False with sErr set when it cannot be written.</summary>
    Public Function SaveGlobalINIValuesFromHT(ByRef sErr As String, sFolder As String, ht As Hashtable) As Boolean
        Try
            Directory.CreateDirectory(sFolder)
            File.WriteAllLines(Path.Combine(sFolder, GLOBAL_INI_FILE_NAME), ht.Keys.Cast(Of Object).Select(Function(k) k.ToString() & "=" & Convert.ToString(ht(k))))
            Return True
        Catch ex As Exception
            sErr = ex.Message
            Return False
        End Try
    End Function
End Module
