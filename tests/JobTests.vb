' Tests the conversion end to end, through Form1's controls and through the GetHBM and FreeHDib
' functions. Each test writes its PCL input as ASCII text into a private temporary folder, with
' "^" standing for ESC. Form1 conversions are checked by the result label and by the PDF written.
' ClosingBoxes is wrapped around calls that are expected to open other forms; it closes them and
' counts them.
Imports System.Drawing
Imports System.IO
Imports System.Linq
Imports System.Runtime.InteropServices
Imports System.Windows.Forms
Imports PdfSharp.Pdf.IO
Imports PclPdf_Net
Imports Xunit

Public Class JobTests
    ''' <summary>
    ''' xUnit creates a new instance of the class for each test, so each test gets its own random
    ''' folder.
    ''' </summary>
    Private ReadOnly folder As String = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())

    Public Sub New()
        Directory.CreateDirectory(folder)
    End Sub

    Private Function WritePcl(ByVal name As String, ByVal text As String) As String
        Dim pcl As String = Path.Combine(folder, name)
        ' Each "^" becomes ESC (27), so escape sequences can be written readably; ASCII keeps
        ' every character to one byte.
        File.WriteAllText(pcl, text.Replace("^", ChrW(27)), System.Text.Encoding.ASCII)
        Return pcl
    End Function

    ' Clicks GoPdf on a new Form1 with the paths typed in, and returns the result label.
    Private Function Convert(ByVal pcl As String, ByVal pdf As String) As String
        Using form As New Form1()
            form.Show()
            form.PclInput.Text = pcl
            form.OutputName.Text = pdf
            form.GoPdf.PerformClick()
            Return form.ResultText.Text
        End Using
    End Function

    ' Runs action while a timer closes each message box that it opens; returns how many it closed.
    Private Function ClosingBoxes(ByVal action As Action) As Integer
        Dim closed As Integer = 0
        ' A Windows Forms timer, so Tick runs on the UI thread's message loop while action is
        ' running. Each tick closes every open form other than Form1 and adds it to the count.
        Using timer As New Timer With {.Interval = 100}
            AddHandler timer.Tick, Sub()
                                       For Each box As Form In Application.OpenForms.Cast(Of Form).ToList()
                                           If Not TypeOf box Is Form1 Then box.Close() : closed += 1
                                       Next
                                   End Sub
            timer.Start()
            action()
        End Using
        Return closed
    End Function

    <Fact>
    Public Sub ConvertsTwoPagesToPdf()
        ' Expects two pages. The ESC E at each end and the form feed after "Second page" start no
        ' extra page. The 3 bytes after ESC*b3W are data, not text.
        Dim pcl As String = WritePcl("two.pcl", "^E^&l0O^(s0p12h10v0s0b3T^&a1RFirst page" & vbCrLf & "^*b3W" & ChrW(1) & ChrW(2) & ChrW(3) & "more" & vbFormFeed & "Second page" & vbCrLf & vbFormFeed & "^E")
        Dim pdf As String = Path.Combine(folder, "two.pdf")

        Assert.Equal("OK", Convert(pcl, pdf))
        Using doc = PdfReader.Open(pdf, PdfDocumentOpenMode.Import)
            Assert.Equal(2, doc.PageCount)
            Assert.Equal("The Title", doc.Info.Title)
        End Using
    End Sub

    <Fact>
    Public Sub MissingInputShowsErrorAndWritesNoPdf()
        Dim pdf As String = Path.Combine(folder, "none.pdf")

        Assert.Matches("^Error \(\d+\)$", Convert(Path.Combine(folder, "missing.pcl"), pdf))
        Assert.False(File.Exists(pdf))
    End Sub

    <Fact>
    Public Sub InputEndingInsideEscapeStillConverts()
        Dim pdf As String = Path.Combine(folder, "cut.pdf")

        ' ESC*b9W asks for 9 data bytes, but only 2 follow, so the input ends inside the data. The
        ' test still expects "OK" and a PDF.
        Assert.Equal("OK", Convert(WritePcl("cut.pcl", "Some text" & vbCrLf & "^*b9W12"), pdf))
        Assert.True(File.Exists(pdf))
    End Sub

    <Fact>
    Public Sub GetHBMRendersPageOneAndFreeHDibFreesIt()
        Dim pcl As String = WritePcl("page.pcl", "Page one" & vbFormFeed & "Page two")
        Dim handle As IntPtr
        Assert.Equal(1, ClosingBoxes(Sub() handle = GetHBM(pcl, IntPtr.Zero)))
        Assert.NotEqual(IntPtr.Zero, handle)
        Dim bmp As Bitmap = CType(GCHandle.FromIntPtr(handle).Target, Bitmap)
        ' 2550 x 3300 is 8.5 x 11 inches at 300 dpi.
        Assert.Equal(New Size(2550, 3300), bmp.Size)
        Assert.Equal(300.0F, bmp.HorizontalResolution)

        Assert.Equal(0, ClosingBoxes(Sub() FreeHDib(handle)))
        ' Freeing disposed the bitmap, so reading a property now throws.
        Assert.Throws(Of ArgumentException)(Function() bmp.Width)
        ' A second free of the same handle is expected to open one form.
        Assert.Equal(1, ClosingBoxes(Sub() FreeHDib(handle)))

        Assert.Equal(1, ClosingBoxes(Sub() handle = GetHBM(Path.Combine(folder, "missing.pcl"), IntPtr.Zero)))
        Assert.Equal(IntPtr.Zero, handle)
    End Sub
End Class
