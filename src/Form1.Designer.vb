<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Form1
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
        Me.CriteriaController1 = New backdoorscraper.CriteriaController()
        Me.CheckBox1 = New System.Windows.Forms.CheckBox()
        Me.lblSeedsLeft = New System.Windows.Forms.Label()
        Me.txtSearch = New System.Windows.Forms.TextBox()
        Me.btnSearch = New System.Windows.Forms.Button()
        Me.SeedPanel = New System.Windows.Forms.Panel()
        Me.ObjPanel = New System.Windows.Forms.FlowLayoutPanel()
        Me.ImgBox = New System.Windows.Forms.PictureBox()
        Me.LabelBox = New System.Windows.Forms.TextBox()
        Me.SuspendLayout()
        '
        'CriteriaController1
        '
        Me.CriteriaController1.Location = New System.Drawing.Point(12, 12)
        Me.CriteriaController1.Name = "CriteriaController1"
        Me.CriteriaController1.Size = New System.Drawing.Size(850, 225)
        Me.CriteriaController1.TabIndex = 0
        '
        'CheckBox1
        '
        Me.CheckBox1.AutoSize = True
        Me.CheckBox1.Location = New System.Drawing.Point(870, 15)
        Me.CheckBox1.Name = "CheckBox1"
        Me.CheckBox1.Size = New System.Drawing.Size(170, 17)
        Me.CheckBox1.TabIndex = 1
        Me.CheckBox1.Text = "Focus follows the started seed"
        Me.CheckBox1.UseVisualStyleBackColor = True
        '
        'lblSeedsLeft
        '
        Me.lblSeedsLeft.AutoSize = True
        Me.lblSeedsLeft.Location = New System.Drawing.Point(870, 40)
        Me.lblSeedsLeft.Name = "lblSeedsLeft"
        Me.lblSeedsLeft.Size = New System.Drawing.Size(70, 13)
        Me.lblSeedsLeft.TabIndex = 2
        Me.lblSeedsLeft.Text = "Seeds left: 0"
        '
        'txtSearch
        '
        Me.txtSearch.Location = New System.Drawing.Point(870, 70)
        Me.txtSearch.Name = "txtSearch"
        Me.txtSearch.Size = New System.Drawing.Size(180, 20)
        Me.txtSearch.TabIndex = 3
        '
        'btnSearch
        '
        Me.btnSearch.Location = New System.Drawing.Point(1058, 68)
        Me.btnSearch.Name = "btnSearch"
        Me.btnSearch.Size = New System.Drawing.Size(75, 23)
        Me.btnSearch.TabIndex = 4
        Me.btnSearch.Text = "Search"
        Me.btnSearch.UseVisualStyleBackColor = True
        '
        'SeedPanel
        '
        Me.SeedPanel.AutoScroll = True
        Me.SeedPanel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.SeedPanel.Location = New System.Drawing.Point(12, 245)
        Me.SeedPanel.Name = "SeedPanel"
        Me.SeedPanel.Size = New System.Drawing.Size(360, 455)
        Me.SeedPanel.TabIndex = 5
        '
        'ObjPanel
        '
        Me.ObjPanel.AutoScroll = True
        Me.ObjPanel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.ObjPanel.Location = New System.Drawing.Point(380, 245)
        Me.ObjPanel.Name = "ObjPanel"
        Me.ObjPanel.Size = New System.Drawing.Size(440, 455)
        Me.ObjPanel.TabIndex = 6
        '
        'ImgBox
        '
        Me.ImgBox.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.ImgBox.Location = New System.Drawing.Point(830, 245)
        Me.ImgBox.Name = "ImgBox"
        Me.ImgBox.Size = New System.Drawing.Size(300, 300)
        Me.ImgBox.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.ImgBox.TabIndex = 7
        Me.ImgBox.TabStop = False
        '
        'LabelBox
        '
        Me.LabelBox.Location = New System.Drawing.Point(830, 555)
        Me.LabelBox.Name = "LabelBox"
        Me.LabelBox.ReadOnly = True
        Me.LabelBox.Size = New System.Drawing.Size(300, 20)
        Me.LabelBox.TabIndex = 8
        '
        'Form1
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.ClientSize = New System.Drawing.Size(1145, 712)
        Me.Controls.Add(Me.LabelBox)
        Me.Controls.Add(Me.ImgBox)
        Me.Controls.Add(Me.ObjPanel)
        Me.Controls.Add(Me.SeedPanel)
        Me.Controls.Add(Me.btnSearch)
        Me.Controls.Add(Me.txtSearch)
        Me.Controls.Add(Me.lblSeedsLeft)
        Me.Controls.Add(Me.CheckBox1)
        Me.Controls.Add(Me.CriteriaController1)
        Me.Name = "Form1"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents CriteriaController1 As backdoorscraper.CriteriaController
    Friend WithEvents CheckBox1 As System.Windows.Forms.CheckBox
    Friend WithEvents lblSeedsLeft As System.Windows.Forms.Label
    Friend WithEvents txtSearch As System.Windows.Forms.TextBox
    Friend WithEvents btnSearch As System.Windows.Forms.Button
    Friend WithEvents SeedPanel As System.Windows.Forms.Panel
    Friend WithEvents ObjPanel As System.Windows.Forms.FlowLayoutPanel
    Friend WithEvents ImgBox As System.Windows.Forms.PictureBox
    Friend WithEvents LabelBox As System.Windows.Forms.TextBox

End Class
