' Helper of the MapWinGIS stand-ins, not a member of the library: the one reader and writer of
' dBASE III tables (.dbf) with C, N, F, L and D fields. The Shapefile stand-in keeps its attribute
' table in it, and other stand-ins that read or write dBASE files can use it too.
' Values: C String, N Integer (no decimals) or Double, F Double, L Boolean, D Date; blank is Nothing.
Namespace MapWinGIS
    ''' <summary>
    ''' DbfTable holds a dBASE table as a list of field definitions and a list of rows, each row one
    ''' object per field in field order; Read fills both from a file and Write rebuilds the whole
    ''' file from them. Parse turns each fixed-width cell into a value, and Format pads or cuts a
    ''' value to exactly the field's width, so a field's Length sets how much of a value survives a
    ''' write.
    ''' </summary>
    Public Class DbfField
        Public Name As String
        Public Type As Char
        Public Length As Integer
        Public Decimals As Integer

        Public Sub New(ByVal Name As String, ByVal Type As Char, ByVal Length As Integer, ByVal Decimals As Integer)
            Me.Name = Name : Me.Type = Type : Me.Length = Length : Me.Decimals = Decimals
        End Sub
    End Class

    Public Class DbfTable
        Public ReadOnly Fields As New List(Of DbfField)
        Public ReadOnly Rows As New List(Of Object())
        Private Shared ReadOnly Enc As Text.Encoding = Text.Encoding.GetEncoding(1252)
        Private Shared ReadOnly Inv As Globalization.CultureInfo = Globalization.CultureInfo.InvariantCulture

        Public Shared Function Read(ByVal Path As String) As DbfTable
            Dim t As New DbfTable
            Dim b As Byte() = IO.File.ReadAllBytes(Path)
            Dim n As Integer = BitConverter.ToInt32(b, 4)
            Dim headLen As Integer = BitConverter.ToUInt16(b, 8), recLen As Integer = BitConverter.ToUInt16(b, 10)
            Dim p As Integer = 32
            Do While p + 32 <= headLen AndAlso b(p) <> &HD
                Dim name As String = Enc.GetString(b, p, 11).Split(ChrW(0))(0).Trim()
                t.Fields.Add(New DbfField(name, ChrW(b(p + 11)), b(p + 16), b(p + 17)))
                p += 32
            Loop
            For i As Integer = 0 To n - 1
                Dim o As Integer = headLen + i * recLen + 1
                If o - 1 + recLen > b.Length Then Exit For
                Dim row(t.Fields.Count - 1) As Object
                For j As Integer = 0 To t.Fields.Count - 1
                    row(j) = Parse(t.Fields(j), Enc.GetString(b, o, t.Fields(j).Length))
                    o += t.Fields(j).Length
                Next
                t.Rows.Add(row)
            Next
            Return t
        End Function

        Public Sub Write(ByVal Path As String)
            Dim recLen As Integer = 1 + Fields.Sum(Function(f) f.Length)
            Using w As New IO.BinaryWriter(IO.File.Create(Path))
                w.Write(New Byte() {3, CByte(Today.Year - 1900), CByte(Today.Month), CByte(Today.Day)})
                w.Write(Rows.Count) : w.Write(CShort(33 + 32 * Fields.Count)) : w.Write(CShort(recLen))
                w.Write(New Byte(19) {})
                For Each f As DbfField In Fields
                    Dim d(31) As Byte
                    Enc.GetBytes(f.Name, 0, Math.Min(10, f.Name.Length), d, 0)
                    d(11) = CByte(AscW(f.Type)) : d(16) = CByte(f.Length) : d(17) = CByte(f.Decimals)
                    w.Write(d)
                Next
                w.Write(CByte(&HD))
                For Each row As Object() In Rows
                    w.Write(CByte(32))
                    For j As Integer = 0 To Fields.Count - 1
                        w.Write(Enc.GetBytes(Format(Fields(j), If(j < row.Length, row(j), Nothing))))
                    Next
                Next
                w.Write(CByte(&H1A))
            End Using
        End Sub

        Private Shared Function Parse(ByVal f As DbfField, ByVal s As String) As Object
            Dim t As String = s.Trim(" "c, ChrW(0))
            Select Case f.Type
                Case "N"c, "F"c
                    Dim d As Double
                    If Not Double.TryParse(t, Globalization.NumberStyles.Float, Inv, d) Then Return Nothing
                    If f.Type = "N"c AndAlso f.Decimals = 0 AndAlso Math.Abs(d) <= Integer.MaxValue Then Return CInt(d)
                    Return d
                Case "L"c
                    If t = "" OrElse t = "?" Then Return Nothing
                    Return "TtYy".IndexOf(t(0)) >= 0
                Case "D"c
                    Dim d As Date
                    If Date.TryParseExact(t, "yyyyMMdd", Inv, Globalization.DateTimeStyles.None, d) Then Return d
                    Return Nothing
                Case Else
                    Return s.TrimEnd(" "c, ChrW(0))
            End Select
        End Function

        ''' <summary>The value as exactly f.Length characters: numbers right-aligned, the rest left-aligned.</summary>
        Private Shared Function Format(ByVal f As DbfField, ByVal v As Object) As String
            Dim s As String = ""
            Dim numeric As Boolean = f.Type = "N"c OrElse f.Type = "F"c
            If v IsNot Nothing AndAlso Not IsDBNull(v) Then
                Select Case f.Type
                    Case "N"c, "F"c : s = CDbl(v).ToString("F" & f.Decimals, Inv)
                    Case "L"c : s = If(CBool(v), "T", "F")
                    Case "D"c : s = CDate(v).ToString("yyyyMMdd", Inv)
                    Case Else : s = CStr(v)
                End Select
            End If
            s = If(numeric, s.PadLeft(f.Length), s.PadRight(f.Length))
            Return s.Substring(0, f.Length)
        End Function
    End Class
End Namespace
