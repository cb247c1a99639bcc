Imports System.Text

Namespace Ralvaria.Utilities

    ''' <summary>Conversions between binary, hex and integer text.</summary>
    Public Module modBaseConversions
        Public Class Conversions
            ''' <summary>"11010" gives "1A": the bits are read as one number, most significant first.</summary>
            Public Shared Function BinToHex(sBinary As String) As String
                Dim sb As New StringBuilder()
                Dim s = sBinary.PadLeft(((sBinary.Length + 3) \ 4) * 4, "0"c)
                For i = 0 To s.Length - 1 Step 4
                    sb.Append(Convert.ToInt32(s.Substring(i, 4), 2).ToString("X"))
                Next
                Return sb.ToString()
            End Function

            ''' <summary>The hex text of a number with at least iMinDigits digits, e.g. IntToHex(26, 1) = "1A".</summary>
            Public Shared Function IntToHex(lValue As Long, iMinDigits As Integer) As String
                Return lValue.ToString("X" & iMinDigits)
            End Function
        End Class
    End Module

    ''' <summary>
    ''' Wiegand card formats, read from text (setting WiegandFormatData or WF.INI) such as:
    ''' [Wiegand26] / Bits=26 / Field=Even Parity,0,1,DEC / Field=Facility Code,1,8,DEC /
    ''' Field=Employee No,9,16,DEC / Field=Odd Parity,25,1,DEC (one entry a line; the start bit
    ''' counts from 0 at the first bit sent).
    ''' </summary>
    Public Module modWiegandFormats
        Public Enum WIEGAND_READ_CONVERSIONS
            DEC = 0
            HEX = 1
        End Enum

        Public Class WIEGAND_FIELD
            Public Field_Name As String
            Public Start_Bit As Integer
            Public Bit_Length As Integer
            Public Read_Conversion As WIEGAND_READ_CONVERSIONS
        End Class

        Public Class WIEGAND_FORMAT
            Public Format_Name As String
            Public Bit_Count As Integer
            Public Fields As New List(Of WIEGAND_FIELD)
        End Class

        Public g_aWF As WIEGAND_FORMAT() = Nothing

        ''' <summary>Parses the formats into g_aWF; False with sErr set when a line is malformed.</summary>
        Public Function ReadWiegandFormats(sData As String, ByRef sErr As String) As Boolean
            Dim lst As New List(Of WIEGAND_FORMAT)
            Dim wf As WIEGAND_FORMAT = Nothing
            For Each sRaw In If(sData, "").Split({ControlChars.Cr, ControlChars.Lf}, StringSplitOptions.RemoveEmptyEntries)
                Dim sLine = sRaw.Trim()
                If sLine = "" OrElse sLine.StartsWith(";") Then Continue For
                If sLine.StartsWith("[") AndAlso sLine.EndsWith("]") Then
                    wf = New WIEGAND_FORMAT With {.Format_Name = sLine.Substring(1, sLine.Length - 2)}
                    lst.Add(wf)
                    Continue For
                End If
                Dim iEq = sLine.IndexOf("="c)
                If wf Is Nothing OrElse iEq < 0 Then
                    sErr = "Invalid Wiegand format line: " & sLine
                    Return False
                End If
                Dim sKey = sLine.Substring(0, iEq).Trim(), sValue = sLine.Substring(iEq + 1).Trim()
                If sKey.Equals("Bits", StringComparison.OrdinalIgnoreCase) Then
                    wf.Bit_Count = CInt(sValue)
                ElseIf sKey.Equals("Field", StringComparison.OrdinalIgnoreCase) Then
                    Dim parts = sValue.Split(","c)
                    If parts.Length < 3 Then
                        sErr = "Invalid Wiegand field: " & sLine
                        Return False
                    End If
                    wf.Fields.Add(New WIEGAND_FIELD With {.Field_Name = parts(0).Trim(), .Start_Bit = CInt(parts(1)), .Bit_Length = CInt(parts(2)),
                        .Read_Conversion = If(parts.Length > 3 AndAlso parts(3).Trim().Equals("HEX", StringComparison.OrdinalIgnoreCase), WIEGAND_READ_CONVERSIONS.HEX, WIEGAND_READ_CONVERSIONS.DEC)})
                End If
            Next
            g_aWF = lst.ToArray()
            Return True
        End Function
    End Module

    ''' <summary>A badge as Wiegand bits: built from a badge number, or read from the hex that a reader sends.</summary>
    Public Class cWiegandBadgeInput
        Public Enum DATA_SOURCE
            MANUAL = 0
            HEX_STRING = 1
            OTHER = 2
        End Enum

        Private ReadOnly m_aFormats As modWiegandFormats.WIEGAND_FORMAT()
        Private ReadOnly m_sBadgeNo As String = ""

        Public Sub New(src As DATA_SOURCE, iBitCount As Integer, iFacilityCode As Integer, aFormats As modWiegandFormats.WIEGAND_FORMAT())
            m_aFormats = aFormats
        End Sub

        ''' <summary>
        ''' sHex is "0x", the bit count in two hex digits, then the card bits in hex, e.g.
        ''' "0x1A" + "0001A2B3". The badge number is the Employee No field of the format with that
        ''' bit count; without one the text stays empty.
        ''' </summary>
        Public Sub New(src As DATA_SOURCE, sHex As String, iBitCount As Integer, iFacilityCode As Integer, aFormats As modWiegandFormats.WIEGAND_FORMAT())
            m_aFormats = aFormats
            If src <> DATA_SOURCE.HEX_STRING OrElse aFormats Is Nothing Then Return
            Dim s = sHex.Replace("0x", "")
            If s.Length < 3 Then Return
            Dim iBits = Convert.ToInt32(s.Substring(0, 2), 16)
            Dim sBin = String.Concat(s.Substring(2).Select(Function(c) Convert.ToString(Convert.ToInt32(c.ToString(), 16), 2).PadLeft(4, "0"c)))
            If sBin.Length < iBits Then Return
            sBin = sBin.Substring(sBin.Length - iBits)
            Dim wf = aFormats.FirstOrDefault(Function(f) f IsNot Nothing AndAlso f.Bit_Count = iBits)
            If wf Is Nothing Then Return
            Dim fld = wf.Fields.FirstOrDefault(Function(f) f.Field_Name.Contains("Employee No"))
            If fld Is Nothing Then Return
            Dim lValue = Convert.ToInt64(sBin.Substring(fld.Start_Bit, fld.Bit_Length), 2)
            m_sBadgeNo = If(fld.Read_Conversion = modWiegandFormats.WIEGAND_READ_CONVERSIONS.HEX, lValue.ToString("X"), lValue.ToString())
        End Sub

        Public Overrides Function ToString() As String
            Return m_sBadgeNo
        End Function

        ''' <summary>
        ''' The bits of a badge in a format: Facility and Employee No fields get their values,
        ''' a leading Even Parity bit covers the first half of the other bits and a trailing Odd
        ''' Parity bit the second half.
        ''' </summary>
        Public Function CreateBinaryFromFormat(lBadgeNo As Long, iFacilityCode As Integer, wf As modWiegandFormats.WIEGAND_FORMAT) As String
            Dim bits = New String("0"c, wf.Bit_Count).ToCharArray()
            For Each fld In wf.Fields
                Dim lValue As Long = -1
                If fld.Field_Name.Contains("Facility") Then lValue = iFacilityCode
                If fld.Field_Name.Contains("Employee No") Then lValue = lBadgeNo
                If lValue < 0 Then Continue For
                Dim s = Convert.ToString(lValue, 2)
                If s.Length > fld.Bit_Length Then Throw New ArgumentException(fld.Field_Name & " does not fit in " & fld.Bit_Length & " bits")
                s.PadLeft(fld.Bit_Length, "0"c).CopyTo(0, bits, fld.Start_Bit, fld.Bit_Length)
            Next
            Dim iHalf = (wf.Bit_Count - 2) \ 2
            For Each fld In wf.Fields
                If fld.Field_Name.Contains("Even Parity") Then
                    bits(fld.Start_Bit) = If(New String(bits, 1, iHalf).Count(Function(c) c = "1"c) Mod 2 = 1, "1"c, "0"c)
                ElseIf fld.Field_Name.Contains("Odd Parity") Then
                    bits(fld.Start_Bit) = If(New String(bits, 1 + iHalf, wf.Bit_Count - 2 - iHalf).Count(Function(c) c = "1"c) Mod 2 = 0, "1"c, "0"c)
                End If
            Next
            Return New String(bits)
        End Function
    End Class

End Namespace
