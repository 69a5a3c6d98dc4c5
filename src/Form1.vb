' Takes the input and output paths from the form's text boxes, passes them to ConvertPclToPdf in
' Module1, and writes the progress and outcome into ResultText. The constructor takes a device
' context from the form's Graphics and stores it in hdc, and it starts hDib as a zero handle.
Imports PageTech.PclConvert

Public Class Form1
    Dim hDib As IntPtr
    Dim g As Graphics
    Dim hdc As IntPtr

    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        g = Me.CreateGraphics
        hdc = g.GetHdc
        hDib = IntPtr.Zero

    End Sub

    Private Sub Form1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

    End Sub

    Private Sub GoPdf_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles GoPdf.Click
        Dim iCounter As Integer
        Dim res As Integer = 0

        For iCounter = 1 To 1
            ResultText.Text = "Last was " & res.ToString & ", Converting " & iCounter.ToString & " ..."
            ResultText.Show()
            ' The conversion runs on the UI thread, so Update repaints the label now and the
            ' "Converting" text shows before the call blocks.
            ResultText.Update()
            res = ConvertPclToPdf(PclInput.Text, OutputName.Text)
            ' ICONV_DATA_MISSING is shown as OK, the same as ICONV_OK; any other status code is
            ' shown as an error with its number.
            If (((res <> ePclStatus.ICONV_OK) And (res <> ePclStatus.ICONV_DATA_MISSING))) Then
                ResultText.Text = "Error (" & res.ToString & ")"

            Else
                ResultText.Text = "OK"
            End If
            ResultText.Show()
            ResultText.Update()
        Next iCounter

    End Sub

End Class
