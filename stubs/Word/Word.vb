' Stand-in for the Microsoft.Office.Interop.Word assembly, written for this project (it is not
' Microsoft's interop assembly and needs no COM or Word): plain classes with the few members
' Visor.vb calls. Documents.Open reads the document's text (.txt and other plain text; .docx/.docm
' from word/document.xml; legacy .doc from its piece table, best effort; RTF saved as .doc is read
' as RTF). Selection.WholeStory + Selection.Copy put that text on the WinForms clipboard as RTF
' (made from the plain text) and as plain text, which is what Visor pastes into its RichTextBox.
' Formatting is not kept.

Imports System.IO
Imports System.IO.Compression
Imports System.Text
Imports System.Windows.Forms
Imports System.Xml.Linq

Namespace Microsoft.Office.Interop.Word

    ''' <summary>
    ''' Creating this starts no Word process, unlike the interop Application, which launches Word
    ''' through COM and keeps it running until Quit is called.
    ''' </summary>
    Public Class Application
        Private ReadOnly _documents As New Documents()

        Public ReadOnly Property Documents As Documents
            Get
                Return _documents
            End Get
        End Property
    End Class

    Public Class Documents
        ''' <summary>Reads the file's text. Only FileName is used.</summary>
        Public Function Open(FileName As Object, Optional ConfirmConversions As Object = Nothing, Optional [ReadOnly] As Object = Nothing,
                             Optional AddToRecentFiles As Object = Nothing, Optional PasswordDocument As Object = Nothing,
                             Optional PasswordTemplate As Object = Nothing, Optional Revert As Object = Nothing,
                             Optional WritePasswordDocument As Object = Nothing, Optional WritePasswordTemplate As Object = Nothing,
                             Optional Format As Object = Nothing, Optional Encoding As Object = Nothing, Optional Visible As Object = Nothing,
                             Optional OpenAndRepair As Object = Nothing, Optional DocumentDirection As Object = Nothing,
                             Optional NoEncodingDialog As Object = Nothing, Optional XMLTransform As Object = Nothing) As Document
            Dim path = DocumentText.Resolve(CStr(FileName))
            ' A missing file fails in File.ReadAllBytes with FileNotFoundException here, where
            ' Word raises a COMException. The Document returned is also not added to this
            ' Documents collection, which has no Count or Item.
            Return New Document(DocumentText.Read(path))
        End Function
    End Class

    Public Class Document
        Private ReadOnly _window As Window
        Friend ReadOnly Text As String
        Friend ReadOnly Rtf As String

        ''' <summary>An empty document (Visor makes one with New before it opens the real one).</summary>
        Public Sub New()
            Me.New("")
        End Sub

        Friend Sub New(text As String)
            Me.Text = text
            Me.Rtf = DocumentText.ToRtf(text)
            _window = New Window(Me)
        End Sub

        Public ReadOnly Property ActiveWindow As Window
            Get
                Return _window
            End Get
        End Property

        ''' <summary>Nothing is held open; the arguments are ignored.</summary>
        Public Sub Close(Optional SaveChanges As Object = Nothing, Optional OriginalFormat As Object = Nothing,
                         Optional RouteDocument As Object = Nothing)
        End Sub
    End Class

    Public Class Window
        Private ReadOnly _selection As Selection

        Friend Sub New(doc As Document)
            _selection = New Selection(doc)
        End Sub

        Public ReadOnly Property Selection As Selection
            Get
                Return _selection
            End Get
        End Property
    End Class

    Public Class Selection
        Private ReadOnly _doc As Document
        Private _whole As Boolean

        Friend Sub New(doc As Document)
            _doc = doc
        End Sub

        ''' <summary>Selects the whole document.</summary>
        Public Sub WholeStory()
            _whole = True
        End Sub

        ''' <summary>Puts the selection on the clipboard as RTF and as text (Word refuses to copy
        ''' an empty selection, and so does this).</summary>
        Public Sub Copy()
            ' Real Word reports this case as a COMException carrying this message; this stub
            ' throws InvalidOperationException, so a Catch written for COMException will not see
            ' it.
            If Not _whole Then Throw New InvalidOperationException("This command is not available because no text is selected.")
            Dim data As New DataObject()
            data.SetData(DataFormats.Rtf, _doc.Rtf)
            data.SetData(DataFormats.UnicodeText, _doc.Text)
            data.SetData(DataFormats.Text, _doc.Text)
            Clipboard.SetDataObject(data, True)
        End Sub
    End Class

    Friend Module DocumentText

        ' The path as the program's own System.IO calls see it; failing that, with "/" for "\", or
        ' with the last "\" taken as a folder separator (which is where Path.Combine("C:\a\", name)
        ' puts a file on Linux).
        Function Resolve(path As String) As String
            ' On Windows the path is returned untouched, as Word would take it. Only on other
            ' systems does it retry with "/" separators and then with a folder split at the last
            ' "\".
            If File.Exists(path) OrElse IO.Path.DirectorySeparatorChar = "\"c Then Return path
            Dim slashed = path.Replace("\"c, "/"c)
            If File.Exists(slashed) Then Return slashed
            Dim cut = path.LastIndexOf("\"c)
            If cut >= 0 Then
                Dim combined = IO.Path.Combine(path.Substring(0, cut + 1), path.Substring(cut + 1))
                If File.Exists(combined) Then Return combined
            End If
            Return path
        End Function

        Function Read(path As String) As String
            Dim text As String
            Dim b = File.ReadAllBytes(path)
            If b.Length >= 4 AndAlso b(0) = &H50 AndAlso b(1) = &H4B Then
                text = ReadDocx(b)
            ElseIf b.Length >= 5 AndAlso Encoding.ASCII.GetString(b, 0, 5) = "{\rtf" Then
                text = RtfToText(Encoding.GetEncoding(1252).GetString(b))
            ElseIf b.Length >= 8 AndAlso b(0) = &HD0 AndAlso b(1) = &HCF AndAlso b(2) = &H11 AndAlso b(3) = &HE0 Then
                Try
                    text = ReadDoc(b)
                Catch ex As Exception
                    ' A damaged legacy .doc still yields text here, made of runs of at least 8
                    ' readable characters, rather than an error as Word would give.
                    text = PrintableRuns(b)
                End Try
            Else
                text = DecodeText(b)
            End If
            ' Line ends are normalised to LF, so the text put on the clipboard ends lines with LF.
            ' Word's own copy ends them with CRLF, and its Range.Text marks paragraphs with CR.
            Return text.Replace(vbCrLf, vbLf).Replace(vbCr, vbLf)
        End Function

        ' UTF-8 (or a BOM's encoding) when the bytes are valid UTF-8, else Windows-1252.
        Function DecodeText(b As Byte()) As String
            Try
                Using sr As New StreamReader(New MemoryStream(b), New UTF8Encoding(False, True), True)
                    Return sr.ReadToEnd()
                End Using
            Catch ex As DecoderFallbackException
                Return Encoding.GetEncoding(1252).GetString(b)
            End Try
        End Function

        '------------------------------------------------------------ .docx

        Function ReadDocx(b As Byte()) As String
            Using zip As New ZipArchive(New MemoryStream(b), ZipArchiveMode.Read)
                Dim entry = zip.GetEntry("word/document.xml")
                If entry Is Nothing Then Return ""
                Using s = entry.Open()
                    Dim doc = XDocument.Load(s)
                    Dim sb As New StringBuilder()
                    WalkDocx(doc.Root, sb)
                    Return sb.ToString().TrimEnd(ChrW(10))
                End Using
            End Using
        End Function

        ' Each paragraph (also in tables and text boxes) becomes a line; deleted text and field
        ' codes are skipped.
        Sub WalkDocx(e As XElement, sb As StringBuilder)
            For Each n In e.Elements()
                Select Case n.Name.LocalName
                    Case "t" : sb.Append(n.Value)
                    Case "tab" : sb.Append(vbTab)
                    Case "br", "cr" : sb.Append(vbLf)
                    Case "noBreakHyphen" : sb.Append("-"c)
                    Case "delText", "instrText", "rPr", "pPr", "sectPr" ' nothing to show
                    Case "p"
                        WalkDocx(n, sb)
                        sb.Append(vbLf)
                    Case Else : WalkDocx(n, sb)
                End Select
            Next
        End Sub

        '------------------------------------------------------------ legacy .doc (Word 97-2003)

        Function ReadDoc(b As Byte()) As String
            Dim streams = ReadCompoundFile(b)
            Dim wd = streams("WordDocument")
            If BitConverter.ToUInt16(wd, 0) <> &HA5EC Then Throw New InvalidDataException("not a Word document")
            Dim flags = BitConverter.ToUInt16(wd, &HA)
            Dim ccpText = BitConverter.ToInt32(wd, &H4C)
            Dim fcClx = BitConverter.ToInt32(wd, &H1A2), lcbClx = BitConverter.ToInt32(wd, &H1A6)
            Dim tbl = streams(If((flags And &H200) <> 0, "1Table", "0Table"))
            Dim raw As New StringBuilder()
            Dim pos = fcClx
            While pos < fcClx + lcbClx
                If tbl(pos) = 1 Then ' Prc: skip its grpprl
                    pos += 3 + BitConverter.ToInt16(tbl, pos + 1)
                ElseIf tbl(pos) = 2 Then ' Pcdt: the piece table
                    Dim lcb = BitConverter.ToInt32(tbl, pos + 1)
                    Dim plc = pos + 5
                    Dim n = (lcb - 4) \ 12
                    For i = 0 To n - 1
                        Dim cp0 = BitConverter.ToInt32(tbl, plc + 4 * i), cp1 = BitConverter.ToInt32(tbl, plc + 4 * (i + 1))
                        Dim fc = BitConverter.ToUInt32(tbl, plc + 4 * (n + 1) + 8 * i + 2)
                        Dim count = cp1 - cp0
                        If (fc And &H40000000UI) <> 0 Then
                            raw.Append(Encoding.GetEncoding(1252).GetString(wd, CInt((fc And &H3FFFFFFFUI) \ 2UI), count))
                        Else
                            raw.Append(Encoding.Unicode.GetString(wd, CInt(fc), count * 2))
                        End If
                    Next
                    Exit While
                Else
                    Throw New InvalidDataException("bad piece table")
                End If
            End While
            Dim s = raw.ToString()
            If ccpText >= 0 AndAlso ccpText < s.Length Then s = s.Substring(0, ccpText)
            ' Paragraph/line/page marks become line breaks, cell marks tabs; field codes
            ' (between 0x13 and 0x14) go, field results (up to 0x15) stay; other control
            ' characters (pictures, note marks) go.
            Dim sb As New StringBuilder()
            Dim fields As New Stack(Of Boolean)
            For Each ch In s
                Select Case AscW(ch)
                    Case &H13 : fields.Push(True) : Continue For
                    Case &H14 : If fields.Count > 0 Then fields.Pop() : fields.Push(False)
                        Continue For
                    Case &H15 : If fields.Count > 0 Then fields.Pop()
                        Continue For
                End Select
                If fields.Contains(True) Then Continue For
                Select Case AscW(ch)
                    Case &HD, &HB, &HC : sb.Append(vbLf)
                    Case 7 : sb.Append(vbTab)
                    Case 9 : sb.Append(vbTab)
                    Case &H1E : sb.Append("-"c)
                    Case Is < &H20 ' dropped
                    Case Else : sb.Append(ch)
                End Select
            Next
            Return sb.ToString().TrimEnd(ChrW(10))
        End Function

        ' The streams of an OLE compound file, by name.
        Function ReadCompoundFile(b As Byte()) As Dictionary(Of String, Byte())
            Dim secSize = 1 << BitConverter.ToUInt16(b, &H1E)
            Dim miniSize = 1 << BitConverter.ToUInt16(b, &H20)
            Dim dirStart = BitConverter.ToInt32(b, &H30)
            Dim miniCutoff = BitConverter.ToInt32(b, &H38)
            Dim miniFatStart = BitConverter.ToInt32(b, &H3C)
            Dim difatNext = BitConverter.ToInt32(b, &H44)
            Dim perSector = secSize \ 4
            Dim fatSectors As New List(Of Integer)
            For i = 0 To 108
                Dim v = BitConverter.ToInt32(b, &H4C + 4 * i)
                If v >= 0 Then fatSectors.Add(v)
            Next
            Dim guard = 0
            While difatNext >= 0 AndAlso guard < 10000
                Dim off = (difatNext + 1) * secSize
                For i = 0 To perSector - 2
                    Dim v = BitConverter.ToInt32(b, off + 4 * i)
                    If v >= 0 Then fatSectors.Add(v)
                Next
                difatNext = BitConverter.ToInt32(b, off + 4 * (perSector - 1))
                guard += 1
            End While
            Dim fat As New List(Of Integer)
            For Each s In fatSectors
                For i = 0 To perSector - 1
                    fat.Add(BitConverter.ToInt32(b, (s + 1) * secSize + 4 * i))
                Next
            Next
            Dim chain = Function(start As Integer, table As List(Of Integer), unit As Integer, source As Byte(), baseOffset As Integer) As Byte()
                            Dim ms As New MemoryStream()
                            Dim cur = start, steps = 0
                            While cur >= 0 AndAlso cur < table.Count AndAlso steps <= table.Count
                                Dim off = baseOffset + cur * unit
                                ms.Write(source, off, Math.Min(unit, source.Length - off))
                                cur = table(cur)
                                steps += 1
                            End While
                            Return ms.ToArray()
                        End Function
            Dim dir = chain(dirStart, fat, secSize, b, secSize)
            Dim miniStream = chain(BitConverter.ToInt32(dir, &H74), fat, secSize, b, secSize)
            Dim miniFatBytes = chain(miniFatStart, fat, secSize, b, secSize)
            Dim miniFat As New List(Of Integer)
            For i = 0 To miniFatBytes.Length \ 4 - 1
                miniFat.Add(BitConverter.ToInt32(miniFatBytes, 4 * i))
            Next
            Dim result As New Dictionary(Of String, Byte())(StringComparer.OrdinalIgnoreCase)
            For e = 0 To dir.Length \ 128 - 1
                Dim o = e * 128
                If dir(o + &H42) <> 2 Then Continue For ' streams only
                Dim nameLen = BitConverter.ToUInt16(dir, o + &H40)
                Dim name = Encoding.Unicode.GetString(dir, o, Math.Max(0, nameLen - 2))
                Dim start = BitConverter.ToInt32(dir, o + &H74)
                Dim size = CInt(BitConverter.ToUInt32(dir, o + &H78))
                Dim data = If(size < miniCutoff, chain(start, miniFat, miniSize, miniStream, 0), chain(start, fat, secSize, b, secSize))
                If data.Length > size Then Array.Resize(data, size)
                result(name) = data
            Next
            Return result
        End Function

        ' Last resort for a damaged .doc: runs of readable characters.
        Function PrintableRuns(b As Byte()) As String
            Dim sb As New StringBuilder(), run As New StringBuilder()
            For Each x In Encoding.GetEncoding(1252).GetString(b)
                If x >= " "c OrElse x = vbTab OrElse x = vbCr Then
                    run.Append(x)
                Else
                    If run.Length >= 8 Then sb.Append(run.ToString().Replace(vbCr, vbLf)).Append(vbLf)
                    run.Clear()
                End If
            Next
            If run.Length >= 8 Then sb.Append(run.ToString())
            Return sb.ToString()
        End Function

        '------------------------------------------------------------ RTF

        Function ToRtf(text As String) As String
            ' Every copy uses one fixed font, Calibri at \fs22 (RTF sizes are half-points, so 11
            ' pt), whatever the source document used.
            Dim sb As New StringBuilder("{\rtf1\ansi\ansicpg1252\deff0{\fonttbl{\f0\fswiss Calibri;}}\uc1\pard\f0\fs22 ")
            For Each ch In If(text, "")
                Select Case ch
                    Case "\"c : sb.Append("\\")
                    Case "{"c : sb.Append("\{")
                    Case "}"c : sb.Append("\}")
                    Case ChrW(10) : sb.Append("\par" & vbCrLf)
                    Case ChrW(13) ' part of a line break
                    Case ChrW(9) : sb.Append("\tab ")
                    Case Else
                        Dim code = AscW(ch)
                        If code < 128 Then
                            sb.Append(ch)
                        Else
                            sb.Append("\u").Append(If(code > 32767, code - 65536, code)).Append("?")
                        End If
                End Select
            Next
            Return sb.Append("}").ToString()
        End Function

        ' Plain text of an RTF document, roughly: destinations like {\fonttbl ...} and {\* ...}
        ' go, \par and \line become line breaks, \'hh and \uN become characters.
        Function RtfToText(rtf As String) As String
            Dim sb As New StringBuilder()
            Dim skipDepth = -1, depth = 0, i = 0, ucSkip = 1
            Dim skipDest = New HashSet(Of String)({"fonttbl", "colortbl", "stylesheet", "info", "pict", "header", "footer", "listtable", "listoverridetable", "rsidtbl", "generator", "xmlnstbl", "themedata", "colorschememapping", "latentstyles", "datastore"})
            Dim ansi = Encoding.GetEncoding(1252)
            While i < rtf.Length
                Dim ch = rtf(i)
                If ch = "{"c Then
                    depth += 1 : i += 1
                ElseIf ch = "}"c Then
                    If depth = skipDepth Then skipDepth = -1
                    depth -= 1 : i += 1
                ElseIf ch = "\"c AndAlso i + 1 < rtf.Length Then
                    Dim nx = rtf(i + 1)
                    If nx = "'"c AndAlso i + 3 < rtf.Length Then
                        If skipDepth < 0 Then sb.Append(ansi.GetString({Convert.ToByte(rtf.Substring(i + 2, 2), 16)}))
                        i += 4
                    ElseIf nx = "*"c Then
                        If skipDepth < 0 Then skipDepth = depth
                        i += 2
                    ElseIf Char.IsLetter(nx) Then
                        Dim j = i + 1
                        While j < rtf.Length AndAlso Char.IsLetter(rtf(j)) : j += 1 : End While
                        Dim word = rtf.Substring(i + 1, j - i - 1)
                        Dim k = j
                        If k < rtf.Length AndAlso (rtf(k) = "-"c OrElse Char.IsDigit(rtf(k))) Then
                            k += 1
                            While k < rtf.Length AndAlso Char.IsDigit(rtf(k)) : k += 1 : End While
                        End If
                        Dim param = rtf.Substring(j, k - j)
                        If k < rtf.Length AndAlso rtf(k) = " "c Then k += 1
                        i = k
                        If skipDepth >= 0 Then Continue While
                        If skipDest.Contains(word) Then
                            skipDepth = depth
                        ElseIf word = "par" OrElse word = "line" OrElse word = "row" Then
                            sb.Append(vbLf)
                        ElseIf word = "tab" OrElse word = "cell" Then
                            sb.Append(vbTab)
                        ElseIf word = "uc" AndAlso param <> "" Then
                            ucSkip = Integer.Parse(param)
                        ElseIf word = "u" AndAlso param <> "" Then
                            Dim code = Integer.Parse(param)
                            sb.Append(ChrW(If(code < 0, code + 65536, code)))
                            ' skip the \uc fallback characters that follow (plain or \'hh)
                            For f = 1 To ucSkip
                                If i + 3 < rtf.Length AndAlso rtf(i) = "\"c AndAlso rtf(i + 1) = "'"c Then
                                    i += 4
                                ElseIf i < rtf.Length AndAlso rtf(i) <> "\"c AndAlso rtf(i) <> "{"c AndAlso rtf(i) <> "}"c Then
                                    i += 1
                                End If
                            Next
                        End If
                    Else
                        If skipDepth < 0 AndAlso (nx = "\"c OrElse nx = "{"c OrElse nx = "}"c) Then sb.Append(nx)
                        i += 2
                    End If
                Else
                    If skipDepth < 0 AndAlso ch <> ChrW(13) AndAlso ch <> ChrW(10) Then sb.Append(ch)
                    i += 1
                End If
            End While
            Return sb.ToString().TrimEnd(ChrW(10))
        End Function
    End Module

End Namespace
