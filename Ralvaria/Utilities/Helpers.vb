Imports System.Security.Cryptography
Imports System.Text

Namespace Ralvaria.Utilities

    ''' <summary>SHA-1 hashes as lower-case hex text (password hashes of the SHA1 scheme).</summary>
    Public Class clsSHA1
        Public Function CalcHashSHA1(sText As String) As String
            Using sha = SHA1.Create()
                Return modByteFunctions.BytesToHexString(sha.ComputeHash(Encoding.UTF8.GetBytes(sText))).ToLowerInvariant()
            End Using
        End Function
    End Class

    Public Module modByteFunctions
        ''' <summary>Bytes as upper-case hex text without separators, e.g. {1, 171} gives "01AB".</summary>
        Public Function BytesToHexString(by As Byte()) As String
            Return BitConverter.ToString(by).Replace("-", "")
        End Function

        ''' <summary>Hex text without its leading zeros, e.g. "0001A2B3" gives "1A2B3" and "000" gives "0".</summary>
        Public Function ShaveNullOffFrontOfHexString(sHex As String) As String
            Dim s = If(sHex, "").TrimStart("0"c)
            Return If(s = "" AndAlso Not String.IsNullOrEmpty(sHex), "0", s)
        End Function

        ''' <summary>Writes bytes to a file (bAppend: at its end); False when that fails.</summary>
        Public Function ByteArrayToFile(sFile As String, by As Byte(), Optional bAppend As Boolean = False, Optional lOffset As Long = 0) As Boolean
            Try
                Using fs As New IO.FileStream(sFile, If(bAppend, IO.FileMode.Append, IO.FileMode.Create))
                    fs.Write(by, CInt(lOffset), by.Length - CInt(lOffset))
                End Using
                Return True
            Catch ex As Exception
                Return False
            End Try
        End Function
    End Module

    Public Module modSQLServerHelpers
        ''' <summary>Reads the parts of a SQL Server connection string; parts that it lacks stay as they are.</summary>
        Public Sub ParseSQLServerConnectionString(sConn As String, ByRef sServer As String, ByRef sUser As String, ByRef sPassword As String, ByRef sDBName As String,
                                                  ByRef bIntegratedSecurity As Boolean, ByRef sDBPath As String, ByRef sAppName As String)
            Dim b As New Data.Common.DbConnectionStringBuilder()
            Try
                b.ConnectionString = sConn
            Catch ex As ArgumentException
                Return
            End Try
            Dim o As Object = Nothing
            If b.TryGetValue("Data Source", o) OrElse b.TryGetValue("Server", o) Then sServer = CStr(o)
            If b.TryGetValue("User ID", o) OrElse b.TryGetValue("UID", o) Then sUser = CStr(o)
            If b.TryGetValue("Password", o) OrElse b.TryGetValue("PWD", o) Then sPassword = CStr(o)
            If b.TryGetValue("Initial Catalog", o) OrElse b.TryGetValue("Database", o) Then sDBName = CStr(o)
            If b.TryGetValue("Integrated Security", o) Then bIntegratedSecurity = modGeneral.NullToBoolean(o) OrElse String.Equals(CStr(o), "SSPI", StringComparison.OrdinalIgnoreCase)
            If b.TryGetValue("AttachDbFilename", o) Then sDBPath = CStr(o)
            If b.TryGetValue("Application Name", o) Then sAppName = CStr(o)
        End Sub
    End Module

End Namespace

Namespace Ralvaria.Encryption

    ''' <summary>AES-256 of text with a pass phrase: the key is the SHA-256 of the phrase, the result is base-64 of IV + cipher text.</summary>
    Public Class cAES256
        Private Shared Function KeyOf(sKey As String) As Byte()
            Using sha = SHA256.Create()
                Return sha.ComputeHash(Encoding.UTF8.GetBytes(If(sKey, "")))
            End Using
        End Function

        Public Function Encrypt(sText As String, sKey As String) As String
            Using aes = Security.Cryptography.Aes.Create()
                aes.Key = KeyOf(sKey)
                aes.GenerateIV()
                Using enc = aes.CreateEncryptor()
                    Dim plain = Encoding.UTF8.GetBytes(If(sText, ""))
                    Dim cipher = enc.TransformFinalBlock(plain, 0, plain.Length)
                    Return Convert.ToBase64String(aes.IV.Concat(cipher).ToArray())
                End Using
            End Using
        End Function
    End Class

    Public Class DeviceManagement
        ''' <summary>This machine's id as a GUID: the Windows MachineGuid, or /etc/machine-id elsewhere.</summary>
        Public Shared Function GetDeviceId() As String
            Try
                Dim o = Microsoft.Win32.Registry.GetValue("HKEY_LOCAL_MACHINE\SOFTWARE\Microsoft\Cryptography", "MachineGuid", Nothing)
                If o IsNot Nothing Then Return o.ToString()
            Catch ex As Exception
                ' No registry here; the machine-id file is read below.
            End Try
            Dim sId = If(IO.File.Exists("/etc/machine-id"), IO.File.ReadAllText("/etc/machine-id").Trim(), Environment.MachineName)
            Using md5 = Security.Cryptography.MD5.Create()
                Return New Guid(md5.ComputeHash(Encoding.UTF8.GetBytes(sId))).ToString()
            End Using
        End Function
    End Class

End Namespace

Namespace Ralvaria.Utilities

    Public Module modFileFunctions
        ''' <summary>Writes (bAppend: appends) text to a file; sErr gets the reason of a failure.</summary>
        Public Function SaveTextToFile(sText As String, sFile As String, ByRef sErr As String, Optional bAppend As Boolean = False) As Boolean
            Try
                If bAppend Then IO.File.AppendAllText(sFile, sText & Environment.NewLine) Else IO.File.WriteAllText(sFile, sText)
                Return True
            Catch ex As Exception
                sErr = ex.Message
                Return False
            End Try
        End Function
    End Module

    Public Class cMD5Crypt
        Public Shared Function RunMd5HashAsByteArray(by As Byte()) As Byte()
            Using md5 = Security.Cryptography.MD5.Create()
                Return md5.ComputeHash(by)
            End Using
        End Function
    End Class

End Namespace
