Imports System.IO
Imports System.Text

Namespace MINETRA.CoreFoundation.eBook

    ''' <summary>
    ''' The file helpers of the Excel and DBF import screens: checks, the file dialog, opening the file,
    ''' reading a DBF file and naming Excel columns.
    ''' </summary>
    Partial Public Class CLS_EXCEL_SUPPORT

        ''' <summary>False, after telling the user, when the file named in the box does not exist. id is not used.</summary>
        Public Shared Function ValidaArchivoExista(ByVal txt As TextBox, ByRef id As Long) As Boolean
            If File.Exists(txt.Text.Trim) Then Return True
            MessageBox.Show("El archivo '" & txt.Text.Trim & "' no existe", "Aviso")
            Return False
        End Function

        ''' <summary>
        ''' True for an Excel 97-2003 file (.xls with the OLE2 compound-file signature) or, for any other
        ''' extension (the screens read those as DBF), a file with a dBASE header that fits its size.
        ''' </summary>
        Public Shared Function isValidExcelOrDbfFile(ByVal fileName As String) As Boolean
            Try
                Dim head(31) As Byte
                Dim size As Long
                Using fs As New FileStream(fileName, FileMode.Open, FileAccess.Read, FileShare.ReadWrite)
                    size = fs.Length
                    If fs.Read(head, 0, 32) < 32 Then Return False
                End Using
                If UCase(Path.GetExtension(fileName)) = ".XLS" Then
                    Dim ole2() As Byte = {&HD0, &HCF, &H11, &HE0, &HA1, &HB1, &H1A, &HE1}
                    Return head.Take(8).SequenceEqual(ole2)
                End If
                Return IsDbfHeader(head, size)
            Catch ex As Exception
                Return False
            End Try
        End Function

        ''' <summary>
        ''' A known dBASE/FoxPro version byte, a header of 32 bytes plus whole 32-byte field descriptors and
        ''' the terminator (FoxPro adds a 263-byte backlink), and header + records filling the file (an end
        ''' mark byte may follow).
        ''' </summary>
        Private Shared Function IsDbfHeader(ByVal head() As Byte, ByVal size As Long) As Boolean
            Dim versions() As Byte = {&H2, &H3, &H4, &H5, &H30, &H31, &H32, &H43, &H63, &H83, &H8B, &H8E, &HCB, &HF5, &HFB}
            Dim records As Long = BitConverter.ToUInt32(head, 4)
            Dim headerLen As Integer = BitConverter.ToUInt16(head, 8)
            Dim recordLen As Integer = BitConverter.ToUInt16(head, 10)
            If Not versions.Contains(head(0)) OrElse recordLen < 2 Then Return False
            If (headerLen - 33) Mod 32 <> 0 AndAlso (headerLen - 33 - 263) Mod 32 <> 0 Then Return False
            If headerLen < 65 Then Return False
            Dim expected As Long = headerLen + records * recordLen
            Return size = expected OrElse size = expected + 1
        End Function

        ''' <summary>The file chosen in an open-file dialog for .xls and .dbf files, starting in folder a on file b; "" when cancelled.</summary>
        Public Shared Function getFileNameFromUser(ByVal a As String, ByVal b As String) As String
            Using dlg As New OpenFileDialog
                dlg.Title = "Seleccione el archivo Excel 97-2003 o DBF"
                dlg.Filter = "Excel 97-2003 o DBF (*.xls;*.dbf)|*.xls;*.XLS;*.dbf;*.DBF|Todos los archivos (*.*)|*.*"
                dlg.InitialDirectory = a
                dlg.FileName = b
                If dlg.ShowDialog() <> DialogResult.OK Then Return ""
                Return dlg.FileName
            End Using
        End Function

        ''' <summary>Opens the file in Excel; tells the user when Excel can't be started.</summary>
        Public Shared Sub showExcelFile(ByVal fileName As String)
            Try
                Process.Start("EXCEL.EXE", """" & fileName & """")
            Catch ex As Exception
                MessageBox.Show("No es posible abrir el archivo '" & fileName & "': " & ex.Message, "Aviso")
            End Try
        End Sub

        ''' <summary>The Excel name of the 1-based column: 1 is A, 26 is Z, 27 is AA.</summary>
        Public Shared Function getExcelColumnName(ByVal i As Integer) As String
            Dim name As String = ""
            While i > 0
                name = ChrW(AscW("A"c) + (i - 1) Mod 26) & name
                i = (i - 1) \ 26
            End While
            Return name
        End Function

        ''' <summary>
        ''' The records of the DBF file named name (any extension) in the folder dir, as a table named name
        ''' with the file's fields: C and M as text, N and F as numbers, D as dates, L as Boolean, I as
        ''' Integer; other types as text. Deleted records are left out; text is read in the file's code page
        ''' (Latin-1 when it names none or an unknown one).
        ''' </summary>
        Public Shared Function QueryDBF(ByVal name As String, ByVal dir As String) As DataTable
            Dim file As String = Directory.GetFiles(dir, name & ".*").FirstOrDefault(
                Function(f) Path.GetFileNameWithoutExtension(f) = name AndAlso UCase(Path.GetExtension(f)) <> ".XLS" AndAlso isValidExcelOrDbfFile(f))
            If file Is Nothing Then Throw New FileNotFoundException("No se encontro el archivo DBF '" & name & "' en " & dir)
            Dim data() As Byte = IO.File.ReadAllBytes(file)
            Dim records As Integer = BitConverter.ToInt32(data, 4)
            Dim headerLen As Integer = BitConverter.ToUInt16(data, 8)
            Dim recordLen As Integer = BitConverter.ToUInt16(data, 10)
            Dim enc As Encoding = DbfEncoding(data(29))

            Dim dt As New DataTable(name)
            Dim types As New List(Of Char), offsets As New List(Of Integer), lengths As New List(Of Integer)
            Dim offset As Integer = 1
            Dim p As Integer = 32
            While p + 32 <= headerLen AndAlso data(p) <> &HD
                Dim fieldName As String = enc.GetString(data, p, 11).Split(ChrW(0))(0).Trim
                Dim t As Char = Char.ToUpper(ChrW(data(p + 11)))
                Dim len As Integer = data(p + 16)
                If t = "C"c Then len += data(p + 17) * 256 ' FoxPro: long character fields
                Select Case t
                    Case "N"c, "F"c : dt.Columns.Add(fieldName, GetType(Double))
                    Case "D"c : dt.Columns.Add(fieldName, GetType(DateTime))
                    Case "L"c : dt.Columns.Add(fieldName, GetType(Boolean))
                    Case "I"c : dt.Columns.Add(fieldName, GetType(Integer))
                    Case Else : dt.Columns.Add(fieldName, GetType(String))
                End Select
                types.Add(t) : offsets.Add(offset) : lengths.Add(len)
                offset += len
                p += 32
            End While

            For r As Integer = 0 To records - 1
                Dim start As Integer = headerLen + r * recordLen
                If start + recordLen > data.Length Then Exit For
                If data(start) = AscW("*"c) Then Continue For
                Dim row As DataRow = dt.NewRow()
                For c As Integer = 0 To types.Count - 1
                    row(c) = DbfValue(types(c), data, start + offsets(c), lengths(c), enc)
                Next
                dt.Rows.Add(row)
            Next
            Return dt
        End Function

        Private Shared Function DbfValue(ByVal t As Char, ByVal data() As Byte, ByVal pos As Integer, ByVal len As Integer, ByVal enc As Encoding) As Object
            If t = "I"c Then Return BitConverter.ToInt32(data, pos)
            Dim s As String = enc.GetString(data, pos, len).TrimEnd(" "c, ChrW(0))
            Select Case t
                Case "N"c, "F"c
                    Dim d As Double
                    If Double.TryParse(s.Trim, Globalization.NumberStyles.Float, Globalization.CultureInfo.InvariantCulture, d) Then Return d
                    Return DBNull.Value
                Case "D"c
                    Dim d As DateTime
                    If DateTime.TryParseExact(s.Trim, "yyyyMMdd", Globalization.CultureInfo.InvariantCulture, Globalization.DateTimeStyles.None, d) Then Return d
                    Return DBNull.Value
                Case "L"c
                    s = s.Trim
                    If s.Length = 1 AndAlso "TtYy".Contains(s) Then Return True
                    If s.Length = 1 AndAlso "FfNn".Contains(s) Then Return False
                    Return DBNull.Value
            End Select
            Return s
        End Function

        ''' <summary>The code page named by the DBF language driver byte; Latin-1 otherwise.</summary>
        Private Shared Function DbfEncoding(ByVal driver As Byte) As Encoding
            Dim codePage As Integer
            Select Case driver
                Case &H1 : codePage = 437
                Case &H2 : codePage = 850
                Case &H3, &H57, &H58, &H59 : codePage = 1252
                Case &H64 : codePage = 852
                Case &H65, &H26 : codePage = 866
                Case &HC8 : codePage = 1250
                Case &HC9 : codePage = 1251
            End Select
            Try
                If codePage > 0 Then Return Encoding.GetEncoding(codePage)
            Catch ex As Exception
            End Try
            Return Encoding.GetEncoding(28591)
        End Function

    End Class

End Namespace
