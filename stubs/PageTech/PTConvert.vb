' Stand-in for the outside PCL converter library (PageTech.PclConvert), which can't be had here.
' It reads a plain subset of PCL (printable text in lines; form feed and ESC E end a page; every
' other escape sequence is skipped by PCL's escape grammar), renders each page's text with
' System.Drawing on a white Letter page, and writes the pages as raster images into a PDF through
' PDFsharp. A bitmap handle is a GCHandle to a System.Drawing.Bitmap, valid until
' pcl32DisposeHandle frees it.
Imports System.Collections.Generic
Imports System.Drawing
Imports System.IO
Imports System.Runtime.InteropServices
Imports System.Text
Imports PdfSharp.Drawing
Imports PdfSharp.Pdf

Namespace PageTech.PclConvert

    Public Class PTConvert
        Private ReadOnly preferences As New Dictionary(Of ePreferenceItem, Integer)
        Private ReadOnly bitmaps As New Dictionary(Of IntPtr, Bitmap)
        Private info As pdfInfoNR
        Private prefs As pdfPrefsNR
        Private callback As StatusCallbackDelegate

        Public Sub pcl32SetPreference(ByVal item As ePreferenceItem, ByVal value As Integer)
            preferences(item) = value
        End Sub

        Public Sub pcl32SetPdfInfoData(ByVal pdfInfo As pdfInfoNR)
            info = pdfInfo
        End Sub

        Public Sub pcl32SetPdfPreferences(ByVal pdfPrefs As pdfPrefsNR)
            prefs = pdfPrefs
        End Sub

        Public Sub pcl32SetStatusCallback(ByVal statusCallback As StatusCallbackDelegate)
            callback = statusCallback
        End Sub

        Public Function pcl32pcl2PdfRaster(ByVal src As String, ByVal dst As String, ByVal dpi As Integer,
                                           ByVal reserved1 As Integer, ByVal reserved2 As Integer) As Integer
            Notify(SCBackR.eStatusCallbackOperation.kStarting, src)
            Try
                Dim pages As List(Of List(Of String)) = Nothing
                Dim res As Integer = ReadPcl(src, pages)
                If res = ePclStatus.ICONV_INPUT_ERROR Then Return res
                Using doc As New PdfDocument()
                    doc.Info.Title = info.szTitle
                    doc.Info.Author = info.szAuthor
                    doc.Info.Subject = info.szSubject
                    doc.Info.Keywords = info.szKeywords
                    doc.Info.Creator = info.szCreator
                    doc.PageLayout = CType(prefs.pagelayout, PdfPageLayout)
                    doc.PageMode = CType(prefs.pagemode, PdfPageMode)
                    For n As Integer = 1 To pages.Count
                        Using bmp As Bitmap = RenderPage(pages(n - 1), dpi, dpi), png As New MemoryStream()
                            bmp.Save(png, Imaging.ImageFormat.Png)
                            Using img As XImage = XImage.FromStream(png)
                                Dim page As PdfPage = doc.AddPage()
                                page.Width = XUnit.FromInch(bmp.Width / dpi)
                                page.Height = XUnit.FromInch(bmp.Height / dpi)
                                Using gfx As XGraphics = XGraphics.FromPdfPage(page)
                                    gfx.DrawImage(img, 0, 0, page.Width.Point, page.Height.Point)
                                End Using
                            End Using
                        End Using
                        Notify(SCBackR.eStatusCallbackOperation.kPageEnd, "Page " & n)
                    Next
                    Try
                        doc.Save(dst)
                    Catch ex As Exception
                        Return ePclStatus.ICONV_OUTPUT_ERROR
                    End Try
                End Using
                Return res
            Finally
                Notify(SCBackR.eStatusCallbackOperation.kDoneStatus, src)
            End Try
        End Function

        Public Function pcl32pcl2MemHDCBitmap(ByVal src As String, ByVal hdc As IntPtr, ByRef hDib As IntPtr,
                                              ByVal page As Integer, ByVal xdpi As Integer, ByVal ydpi As Integer,
                                              ByVal reserved As Integer) As Integer
            hDib = IntPtr.Zero
            Notify(SCBackR.eStatusCallbackOperation.kStarting, src)
            Try
                Dim pages As List(Of List(Of String)) = Nothing
                Dim res As Integer = ReadPcl(src, pages)
                If res = ePclStatus.ICONV_INPUT_ERROR Then Return res
                If page < 1 OrElse page > pages.Count Then Return ePclStatus.ICONV_PAGE_NOT_FOUND
                Dim bmp As Bitmap = RenderPage(pages(page - 1), xdpi, ydpi)
                hDib = GCHandle.ToIntPtr(GCHandle.Alloc(bmp))
                bitmaps(hDib) = bmp
                Notify(SCBackR.eStatusCallbackOperation.kPageEnd, "Page " & page)
                Return res
            Finally
                Notify(SCBackR.eStatusCallbackOperation.kDoneStatus, src)
            End Try
        End Function

        Public Function pcl32DisposeHandle(ByVal handle As IntPtr) As Integer
            Dim bmp As Bitmap = Nothing
            If Not bitmaps.TryGetValue(handle, bmp) Then Return 0
            bitmaps.Remove(handle)
            GCHandle.FromIntPtr(handle).Free()
            bmp.Dispose()
            Return 1
        End Function

        Private Sub Notify(ByVal operation As SCBackR.eStatusCallbackOperation, ByVal name As String)
            If callback Is Nothing Then Return
            Dim status As New SCBackR With {.iOperation = operation, .pName = name}
            callback(status)
        End Sub

        ' Splits the PCL input into pages of text lines. Returns ICONV_INPUT_ERROR when the file
        ' can't be read, ICONV_DATA_MISSING when it ends inside an escape sequence or its data bytes.
        Private Shared Function ReadPcl(ByVal src As String, ByRef pages As List(Of List(Of String))) As Integer
            Dim data As Byte()
            Try
                data = File.ReadAllBytes(src)
            Catch ex As Exception
                Return ePclStatus.ICONV_INPUT_ERROR
            End Try
            pages = New List(Of List(Of String))
            Dim lines As New List(Of String)
            Dim line As New StringBuilder()
            Dim res As Integer = ePclStatus.ICONV_OK
            Dim i As Integer = 0
            While i < data.Length
                Dim b As Byte = data(i)
                i += 1
                If b = 27 Then
                    If i >= data.Length Then res = ePclStatus.ICONV_DATA_MISSING : Exit While
                    Dim c As Byte = data(i)
                    i += 1
                    If c >= &H30 AndAlso c <= &H7E Then
                        ' Two-character sequence; ESC E (reset) ends a page that has text on it.
                        If c = AscW("E"c) AndAlso EndLine(lines, line) Then pages.Add(lines) : lines = New List(Of String)
                    ElseIf c >= &H21 AndAlso c <= &H2F Then
                        ' Parameterized: an optional group character, then value fields each ended
                        ' by a parameter character, lower case going on and upper case ending.
                        If i < data.Length AndAlso data(i) >= &H60 AndAlso data(i) <= &H7E Then i += 1
                        Dim value As Long = 0
                        Dim term As Byte = 0
                        Do
                            If i >= data.Length Then res = ePclStatus.ICONV_DATA_MISSING : Exit While
                            term = data(i)
                            i += 1
                            If term >= &H30 AndAlso term <= &H39 Then
                                value = Math.Min(value * 10 + term - &H30, Integer.MaxValue)
                            ElseIf term >= &H40 AndAlso term <= &H7E Then
                                If term = AscW("W"c) OrElse term = AscW("w"c) Then
                                    If data.Length - i < value Then res = ePclStatus.ICONV_DATA_MISSING : Exit While
                                    i += CInt(value)
                                End If
                                value = 0
                                If term <= &H5E Then Exit Do
                            End If
                        Loop
                    End If
                ElseIf b = 12 Then
                    EndLine(lines, line)
                    pages.Add(lines)
                    lines = New List(Of String)
                ElseIf b = 13 OrElse b = 10 Then
                    ' CR LF ends one line, as does CR or LF alone.
                    If b = 13 AndAlso i < data.Length AndAlso data(i) = 10 Then i += 1
                    EndLine(lines, line)
                ElseIf b >= 32 AndAlso b <> 127 Then
                    line.Append(ChrW(b))
                End If
            End While
            If EndLine(lines, line) Then pages.Add(lines)
            Return res
        End Function

        ' Moves the current line into lines; returns whether the page has any text on it.
        Private Shared Function EndLine(ByVal lines As List(Of String), ByVal line As StringBuilder) As Boolean
            If line.Length > 0 Then lines.Add(line.ToString()) : line.Clear()
            Return lines.Exists(Function(l) l.Trim() <> "")
        End Function

        ' Draws the lines of one page on a white Letter page, 6 lines to the inch from half an inch in.
        Private Shared Function RenderPage(ByVal lines As List(Of String), ByVal xdpi As Integer, ByVal ydpi As Integer) As Bitmap
            Dim bmp As New Bitmap(xdpi * 17 \ 2, ydpi * 11)
            bmp.SetResolution(xdpi, ydpi)
            Using g As Graphics = Graphics.FromImage(bmp), font As New Font(FontFamily.GenericMonospace, 12, GraphicsUnit.Point)
                g.Clear(Color.White)
                For n As Integer = 0 To lines.Count - 1
                    g.DrawString(lines(n), font, Brushes.Black, xdpi \ 2, ydpi \ 2 + n * ydpi \ 6)
                Next
            End Using
            Return bmp
        End Function

    End Class

End Namespace
