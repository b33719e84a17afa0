<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ExamInfo
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.lblSchoolName = New System.Windows.Forms.Label()
        Me.txtSchoolName = New System.Windows.Forms.TextBox()
        Me.lblTitle = New System.Windows.Forms.Label()
        Me.txtTitle = New System.Windows.Forms.TextBox()
        Me.lblGroup = New System.Windows.Forms.Label()
        Me.txtGroup = New System.Windows.Forms.TextBox()
        Me.lblDate = New System.Windows.Forms.Label()
        Me.txtDate = New System.Windows.Forms.TextBox()
        Me.lblTime = New System.Windows.Forms.Label()
        Me.txtTime = New System.Windows.Forms.TextBox()
        Me.lblRubric = New System.Windows.Forms.Label()
        Me.txtRubric = New System.Windows.Forms.TextBox()
        Me.chkExam = New System.Windows.Forms.CheckBox()
        Me.butClose = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'lblSchoolName
        '
        Me.lblSchoolName.Location = New System.Drawing.Point(12, 15)
        Me.lblSchoolName.Name = "lblSchoolName"
        Me.lblSchoolName.Size = New System.Drawing.Size(70, 20)
        Me.lblSchoolName.Text = "School"
        '
        'txtSchoolName
        '
        Me.txtSchoolName.Location = New System.Drawing.Point(90, 12)
        Me.txtSchoolName.Name = "txtSchoolName"
        Me.txtSchoolName.Size = New System.Drawing.Size(250, 20)
        Me.txtSchoolName.TabIndex = 0
        '
        'lblTitle
        '
        Me.lblTitle.Location = New System.Drawing.Point(12, 42)
        Me.lblTitle.Name = "lblTitle"
        Me.lblTitle.Size = New System.Drawing.Size(70, 20)
        Me.lblTitle.Text = "Title"
        '
        'txtTitle
        '
        Me.txtTitle.Location = New System.Drawing.Point(90, 39)
        Me.txtTitle.Name = "txtTitle"
        Me.txtTitle.Size = New System.Drawing.Size(250, 20)
        Me.txtTitle.TabIndex = 1
        '
        'lblGroup
        '
        Me.lblGroup.Location = New System.Drawing.Point(12, 69)
        Me.lblGroup.Name = "lblGroup"
        Me.lblGroup.Size = New System.Drawing.Size(70, 20)
        Me.lblGroup.Text = "Group"
        '
        'txtGroup
        '
        Me.txtGroup.Location = New System.Drawing.Point(90, 66)
        Me.txtGroup.Name = "txtGroup"
        Me.txtGroup.Size = New System.Drawing.Size(250, 20)
        Me.txtGroup.TabIndex = 2
        '
        'lblDate
        '
        Me.lblDate.Location = New System.Drawing.Point(12, 96)
        Me.lblDate.Name = "lblDate"
        Me.lblDate.Size = New System.Drawing.Size(70, 20)
        Me.lblDate.Text = "Date"
        '
        'txtDate
        '
        Me.txtDate.Location = New System.Drawing.Point(90, 93)
        Me.txtDate.Name = "txtDate"
        Me.txtDate.Size = New System.Drawing.Size(250, 20)
        Me.txtDate.TabIndex = 3
        '
        'lblTime
        '
        Me.lblTime.Location = New System.Drawing.Point(12, 123)
        Me.lblTime.Name = "lblTime"
        Me.lblTime.Size = New System.Drawing.Size(70, 20)
        Me.lblTime.Text = "Time"
        '
        'txtTime
        '
        Me.txtTime.Location = New System.Drawing.Point(90, 120)
        Me.txtTime.Name = "txtTime"
        Me.txtTime.Size = New System.Drawing.Size(250, 20)
        Me.txtTime.TabIndex = 4
        '
        'lblRubric
        '
        Me.lblRubric.Location = New System.Drawing.Point(12, 150)
        Me.lblRubric.Name = "lblRubric"
        Me.lblRubric.Size = New System.Drawing.Size(70, 20)
        Me.lblRubric.Text = "Rubric"
        '
        'txtRubric
        '
        Me.txtRubric.AcceptsReturn = True
        Me.txtRubric.Location = New System.Drawing.Point(90, 147)
        Me.txtRubric.Multiline = True
        Me.txtRubric.Name = "txtRubric"
        Me.txtRubric.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.txtRubric.Size = New System.Drawing.Size(250, 100)
        Me.txtRubric.TabIndex = 5
        '
        'chkExam
        '
        Me.chkExam.Location = New System.Drawing.Point(12, 255)
        Me.chkExam.Name = "chkExam"
        Me.chkExam.Size = New System.Drawing.Size(220, 22)
        Me.chkExam.TabIndex = 6
        Me.chkExam.Text = "Exam style (front cover)"
        '
        'butClose
        '
        Me.butClose.Location = New System.Drawing.Point(265, 255)
        Me.butClose.Name = "butClose"
        Me.butClose.Size = New System.Drawing.Size(75, 25)
        Me.butClose.TabIndex = 7
        Me.butClose.Text = "Close"
        '
        'ExamInfo
        '
        Me.CancelButton = Me.butClose
        Me.ClientSize = New System.Drawing.Size(352, 292)
        Me.Controls.AddRange(New System.Windows.Forms.Control() {Me.lblSchoolName, Me.txtSchoolName, Me.lblTitle, Me.txtTitle, Me.lblGroup, Me.txtGroup, Me.lblDate, Me.txtDate, Me.lblTime, Me.txtTime, Me.lblRubric, Me.txtRubric, Me.chkExam, Me.butClose})
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.Name = "ExamInfo"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "Exam front cover"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents lblSchoolName As System.Windows.Forms.Label
    Friend WithEvents txtSchoolName As System.Windows.Forms.TextBox
    Friend WithEvents lblTitle As System.Windows.Forms.Label
    Friend WithEvents txtTitle As System.Windows.Forms.TextBox
    Friend WithEvents lblGroup As System.Windows.Forms.Label
    Friend WithEvents txtGroup As System.Windows.Forms.TextBox
    Friend WithEvents lblDate As System.Windows.Forms.Label
    Friend WithEvents txtDate As System.Windows.Forms.TextBox
    Friend WithEvents lblTime As System.Windows.Forms.Label
    Friend WithEvents txtTime As System.Windows.Forms.TextBox
    Friend WithEvents lblRubric As System.Windows.Forms.Label
    Friend WithEvents txtRubric As System.Windows.Forms.TextBox
    Friend WithEvents chkExam As System.Windows.Forms.CheckBox
    Friend WithEvents butClose As System.Windows.Forms.Button
End Class
