Partial Class Form1
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            g.ReleaseHdc(hdc)
            g.Dispose()
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    ' Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents PclInput As System.Windows.Forms.TextBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents OutputName As System.Windows.Forms.TextBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents GoPdf As System.Windows.Forms.Button
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents PdfResult As System.Windows.Forms.Label
    Friend WithEvents ResultText As System.Windows.Forms.Label
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    Friend WithEvents Iteration As System.Windows.Forms.Label
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.Iteration = New System.Windows.Forms.Label
        Me.PclInput = New System.Windows.Forms.TextBox
        Me.Label3 = New System.Windows.Forms.Label
        Me.OutputName = New System.Windows.Forms.TextBox
        Me.Label4 = New System.Windows.Forms.Label
        Me.GoPdf = New System.Windows.Forms.Button
        Me.Label5 = New System.Windows.Forms.Label
        Me.PdfResult = New System.Windows.Forms.Label
        Me.ResultText = New System.Windows.Forms.Label
        Me.SuspendLayout()
        '
        'Iteration
        '
        Me.Iteration.Location = New System.Drawing.Point(448, 176)
        Me.Iteration.Name = "Iteration"
        Me.Iteration.Size = New System.Drawing.Size(56, 32)
        Me.Iteration.TabIndex = 5
        '
        'PclInput
        '
        Me.PclInput.Location = New System.Drawing.Point(65, 54)
        Me.PclInput.Name = "PclInput"
        Me.PclInput.Size = New System.Drawing.Size(505, 20)
        Me.PclInput.TabIndex = 0
        Me.PclInput.Text = "..\..\..\..\..\..\data\support.pcl"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(48, 32)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(99, 13)
        Me.Label3.TabIndex = 7
        Me.Label3.Text = "PCL Input Filename"
        '
        'OutputName
        '
        Me.OutputName.Location = New System.Drawing.Point(65, 104)
        Me.OutputName.Name = "OutputName"
        Me.OutputName.Size = New System.Drawing.Size(504, 20)
        Me.OutputName.TabIndex = 8
        Me.OutputName.Text = "..\..\..\..\..\..\out\support.pdf"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(49, 86)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(84, 13)
        Me.Label4.TabIndex = 9
        Me.Label4.Text = "Output Filename"
        '
        'GoPdf
        '
        Me.GoPdf.Location = New System.Drawing.Point(113, 145)
        Me.GoPdf.Name = "GoPdf"
        Me.GoPdf.Size = New System.Drawing.Size(147, 23)
        Me.GoPdf.TabIndex = 10
        Me.GoPdf.Text = "Convert To PDF"
        Me.GoPdf.UseVisualStyleBackColor = True
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(291, 149)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(46, 13)
        Me.Label5.TabIndex = 11
        Me.Label5.Text = "Result : "
        '
        'PdfResult
        '
        Me.PdfResult.AutoSize = True
        Me.PdfResult.Location = New System.Drawing.Point(368, 150)
        Me.PdfResult.Name = "PdfResult"
        Me.PdfResult.Size = New System.Drawing.Size(0, 13)
        Me.PdfResult.TabIndex = 12
        '
        'ResultText
        '
        Me.ResultText.AutoSize = True
        Me.ResultText.Location = New System.Drawing.Point(374, 149)
        Me.ResultText.Name = "ResultText"
        Me.ResultText.Size = New System.Drawing.Size(0, 13)
        Me.ResultText.TabIndex = 13
        '
        'Form1
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(632, 227)
        Me.Controls.Add(Me.ResultText)
        Me.Controls.Add(Me.PdfResult)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.GoPdf)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.OutputName)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.PclInput)
        Me.Controls.Add(Me.Iteration)
        Me.Name = "Form1"
        Me.Text = "Form1"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
