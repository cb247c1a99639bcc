Imports System.IO

Namespace Ralvaria.Utilities

    ''' <summary>Conversions of database values (DBNull, Nothing, text) and small helpers shared by the programs.</summary>
    Public Module modGeneral

        Private Function IsNull(o As Object) As Boolean
            Return o Is Nothing OrElse IsDBNull(o)
        End Function

        Public Function NullToString(o As Object, Optional sDefault As String = "") As String
            If IsNull(o) Then Return sDefault
            Return o.ToString()
        End Function

        ''' <summary>An integer from a number, numeric text or a Boolean; iDefault otherwise.</summary>
        Public Function NullToInteger(o As Object, Optional iDefault As Integer = 0) As Integer
            If IsNull(o) Then Return iDefault
            If TypeOf o Is Boolean Then Return If(CBool(o), 1, 0)
            Dim d As Double
            If Double.TryParse(o.ToString(), Globalization.NumberStyles.Any, Globalization.CultureInfo.InvariantCulture, d) AndAlso d >= Integer.MinValue AndAlso d <= Integer.MaxValue Then Return CInt(Math.Truncate(d))
            Return iDefault
        End Function

        Public Function NullToInt(o As Object, Optional iDefault As Integer = 0) As Integer
            Return NullToInteger(o, iDefault)
        End Function

        ''' <summary>True for True, a non-zero number, "true" or "yes"; bDefault for a null or other text.</summary>
        Public Function NullToBoolean(o As Object, Optional bDefault As Boolean = False) As Boolean
            If IsNull(o) Then Return bDefault
            If TypeOf o Is Boolean Then Return CBool(o)
            Dim s = o.ToString().Trim()
            Dim d As Double
            If Double.TryParse(s, Globalization.NumberStyles.Any, Globalization.CultureInfo.InvariantCulture, d) Then Return d <> 0
            If s.Equals("true", StringComparison.OrdinalIgnoreCase) OrElse s.Equals("yes", StringComparison.OrdinalIgnoreCase) Then Return True
            If s.Equals("false", StringComparison.OrdinalIgnoreCase) OrElse s.Equals("no", StringComparison.OrdinalIgnoreCase) Then Return False
            Return bDefault
        End Function

        Public Function NullToBool(o As Object, Optional bDefault As Boolean = False) As Boolean
            Return NullToBoolean(o, bDefault)
        End Function

        Public Function NullToDouble(o As Object, Optional dDefault As Double = 0) As Double
            Dim d As Double
            If IsNull(o) OrElse Not Double.TryParse(o.ToString(), Globalization.NumberStyles.Any, Globalization.CultureInfo.InvariantCulture, d) Then Return dDefault
            Return d
        End Function

        ''' <summary>A date from a date or date text; dtDefault (or Date.MinValue) otherwise.</summary>
        Public Function NullToDate(o As Object, Optional dtDefault As Date = Nothing) As Date
            If IsNull(o) Then Return dtDefault
            If TypeOf o Is Date Then Return CDate(o)
            Dim dt As Date
            If Date.TryParse(o.ToString(), Globalization.CultureInfo.InvariantCulture, Globalization.DateTimeStyles.None, dt) Then Return dt
            If Date.TryParse(o.ToString(), dt) Then Return dt
            Return dtDefault
        End Function

        ''' <summary>The message, type and stack of an exception and its inner exceptions, up to iDepth levels.</summary>
        Public Function GetExceptionText(ex As Exception, Optional iDepth As Integer = 5) As String
            Dim sb As New Text.StringBuilder()
            Dim e = ex
            Dim i = 0
            While e IsNot Nothing AndAlso i < iDepth
                sb.AppendLine(e.GetType().Name & ": " & e.Message)
                If e.StackTrace IsNot Nothing Then sb.AppendLine(e.StackTrace)
                e = e.InnerException
                i += 1
            End While
            Return sb.ToString()
        End Function

        ''' <summary>The folder of the program's files, ending in a path separator.</summary>
        Public Function GetApplicationExecutablePath() As String
            Dim sPath = AppDomain.CurrentDomain.BaseDirectory
            Return If(sPath.EndsWith(Path.DirectorySeparatorChar), sPath, sPath & Path.DirectorySeparatorChar)
        End Function

        ''' <summary>The program's data folder (ProgramData\Ralvaria\XPressEntry\), made when bCreate is set.</summary>
        Public Function GetAndCreateAppDataPath(Optional bCreate As Boolean = True) As String
            Dim sPath = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData), "Ralvaria", "XPressEntry") & Path.DirectorySeparatorChar
            If bCreate Then Directory.CreateDirectory(sPath)
            Return sPath
        End Function

        ''' <summary>A text file's contents; "" with sErr set when it cannot be read.</summary>
        Public Function GetFileContents(sFile As String, ByRef sErr As String) As String
            Try
                Return File.ReadAllText(sFile)
            Catch ex As Exception
                sErr = ex.Message
                Return ""
            End Try
        End Function

        ''' <summary>A serializable object (e.g. a Hashtable of settings) as base-64 text.</summary>
        Public Function SerializeDatatoB64(o As Object) As String
            Using ms As New MemoryStream()
                Dim bf As New Runtime.Serialization.Formatters.Binary.BinaryFormatter()
                bf.Serialize(ms, o)
                Return Convert.ToBase64String(ms.ToArray())
            End Using
        End Function

        Public Function DeSerializeDataFromB64(sB64 As String) As Object
            Using ms As New MemoryStream(Convert.FromBase64String(sB64))
                Dim bf As New Runtime.Serialization.Formatters.Binary.BinaryFormatter()
                Return bf.Deserialize(ms)
            End Using
        End Function

    End Module

End Namespace
