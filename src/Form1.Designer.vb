<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Form1
    Inherits System.Windows.Forms.Form

    'Das Formular überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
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

    'Wird vom Windows Form-Designer benötigt.
    Private components As System.ComponentModel.IContainer

    'Hinweis: Die folgende Prozedur ist für den Windows Form-Designer erforderlich.
    'Das Bearbeiten ist mit dem Windows Form-Designer möglich.  
    'Das Bearbeiten mit dem Code-Editor ist nicht möglich.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Form1))
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.Label15 = New System.Windows.Forms.Label()
        Me.lblTimeShift = New System.Windows.Forms.Label()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.lblRichtungswinkel = New System.Windows.Forms.Label()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.nuPhaseShift = New System.Windows.Forms.NumericUpDown()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.nuDistance = New System.Windows.Forms.NumericUpDown()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.nuTransmitterCount = New System.Windows.Forms.NumericUpDown()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.pbSingle = New PhasedArray.CalmevioScaledPictureBox()
        Me.pbDirectivity = New PhasedArray.CalmevioScaledPictureBox()
        Me.pbWorld = New PhasedArray.CalmevioScaledPictureBox()
        Me.pbDirectiveSingle = New PhasedArray.CalmevioScaledPictureBox()
        Me.vsDistance = New System.Windows.Forms.VScrollBar()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.lblDistance = New System.Windows.Forms.Label()
        Me.GroupBox1.SuspendLayout()
        CType(Me.nuPhaseShift, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.nuDistance, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.nuTransmitterCount, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pbSingle, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pbDirectivity, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pbWorld, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pbDirectiveSingle, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.Label14)
        Me.GroupBox1.Controls.Add(Me.Label15)
        Me.GroupBox1.Controls.Add(Me.lblTimeShift)
        Me.GroupBox1.Controls.Add(Me.Label12)
        Me.GroupBox1.Controls.Add(Me.Label13)
        Me.GroupBox1.Controls.Add(Me.Label11)
        Me.GroupBox1.Controls.Add(Me.Label10)
        Me.GroupBox1.Controls.Add(Me.lblRichtungswinkel)
        Me.GroupBox1.Controls.Add(Me.Label9)
        Me.GroupBox1.Controls.Add(Me.Label8)
        Me.GroupBox1.Controls.Add(Me.Label7)
        Me.GroupBox1.Controls.Add(Me.Label6)
        Me.GroupBox1.Controls.Add(Me.nuPhaseShift)
        Me.GroupBox1.Controls.Add(Me.Label1)
        Me.GroupBox1.Controls.Add(Me.nuDistance)
        Me.GroupBox1.Controls.Add(Me.Label3)
        Me.GroupBox1.Controls.Add(Me.Label2)
        Me.GroupBox1.Controls.Add(Me.nuTransmitterCount)
        Me.GroupBox1.Controls.Add(Me.Label5)
        Me.GroupBox1.Controls.Add(Me.Label4)
        Me.GroupBox1.Location = New System.Drawing.Point(332, 12)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(200, 240)
        Me.GroupBox1.TabIndex = 2
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Parameter"
        '
        'Label14
        '
        Me.Label14.AutoSize = True
        Me.Label14.Location = New System.Drawing.Point(135, 156)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(18, 13)
        Me.Label14.TabIndex = 26
        Me.Label14.Text = "μs"
        '
        'Label15
        '
        Me.Label15.AutoSize = True
        Me.Label15.Location = New System.Drawing.Point(63, 156)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(20, 13)
        Me.Label15.TabIndex = 25
        Me.Label15.Text = "Δt:"
        '
        'lblTimeShift
        '
        Me.lblTimeShift.AutoSize = True
        Me.lblTimeShift.Location = New System.Drawing.Point(85, 157)
        Me.lblTimeShift.Name = "lblTimeShift"
        Me.lblTimeShift.Size = New System.Drawing.Size(16, 13)
        Me.lblTimeShift.TabIndex = 24
        Me.lblTimeShift.Text = "dt"
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.Location = New System.Drawing.Point(84, 49)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(46, 13)
        Me.Label12.TabIndex = 23
        Me.Label12.Text = "342 m/s"
        '
        'Label13
        '
        Me.Label13.AutoSize = True
        Me.Label13.Location = New System.Drawing.Point(4, 49)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(79, 13)
        Me.Label13.TabIndex = 22
        Me.Label13.Text = "Schallgeschw.:"
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.Location = New System.Drawing.Point(135, 140)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(11, 13)
        Me.Label11.TabIndex = 21
        Me.Label11.Text = "°"
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Location = New System.Drawing.Point(41, 140)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(43, 13)
        Me.Label10.TabIndex = 20
        Me.Label10.Text = "Winkel:"
        '
        'lblRichtungswinkel
        '
        Me.lblRichtungswinkel.AutoSize = True
        Me.lblRichtungswinkel.Location = New System.Drawing.Point(85, 141)
        Me.lblRichtungswinkel.Name = "lblRichtungswinkel"
        Me.lblRichtungswinkel.Size = New System.Drawing.Size(21, 13)
        Me.lblRichtungswinkel.TabIndex = 19
        Me.lblRichtungswinkel.Text = "phi"
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(135, 94)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(23, 13)
        Me.Label9.TabIndex = 18
        Me.Label9.Text = "mm"
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(135, 120)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(23, 13)
        Me.Label8.TabIndex = 17
        Me.Label8.Text = "% λ"
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(85, 36)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(41, 13)
        Me.Label7.TabIndex = 16
        Me.Label7.Text = "40 kHz"
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(85, 20)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(41, 13)
        Me.Label6.TabIndex = 15
        Me.Label6.Text = "8,6 mm"
        '
        'nuPhaseShift
        '
        Me.nuPhaseShift.Increment = New Decimal(New Integer() {10, 0, 0, 0})
        Me.nuPhaseShift.Location = New System.Drawing.Point(88, 118)
        Me.nuPhaseShift.Minimum = New Decimal(New Integer() {100, 0, 0, -2147483648})
        Me.nuPhaseShift.Name = "nuPhaseShift"
        Me.nuPhaseShift.Size = New System.Drawing.Size(44, 20)
        Me.nuPhaseShift.TabIndex = 14
        Me.nuPhaseShift.Value = New Decimal(New Integer() {30, 0, 0, 0})
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(3, 120)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(81, 13)
        Me.Label1.TabIndex = 13
        Me.Label1.Text = "Phasenversch.:"
        '
        'nuDistance
        '
        Me.nuDistance.Increment = New Decimal(New Integer() {5, 0, 0, 0})
        Me.nuDistance.Location = New System.Drawing.Point(87, 92)
        Me.nuDistance.Minimum = New Decimal(New Integer() {10, 0, 0, 0})
        Me.nuDistance.Name = "nuDistance"
        Me.nuDistance.Size = New System.Drawing.Size(44, 20)
        Me.nuDistance.TabIndex = 12
        Me.nuDistance.Value = New Decimal(New Integer() {50, 0, 0, 0})
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(35, 94)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(49, 13)
        Me.Label3.TabIndex = 11
        Me.Label3.Text = "Abstand:"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(22, 66)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(62, 13)
        Me.Label2.TabIndex = 10
        Me.Label2.Text = "Transmitter:"
        '
        'nuTransmitterCount
        '
        Me.nuTransmitterCount.Location = New System.Drawing.Point(88, 64)
        Me.nuTransmitterCount.Maximum = New Decimal(New Integer() {20, 0, 0, 0})
        Me.nuTransmitterCount.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.nuTransmitterCount.Name = "nuTransmitterCount"
        Me.nuTransmitterCount.Size = New System.Drawing.Size(43, 20)
        Me.nuTransmitterCount.TabIndex = 9
        Me.nuTransmitterCount.Value = New Decimal(New Integer() {5, 0, 0, 0})
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(21, 36)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(63, 13)
        Me.Label5.TabIndex = 8
        Me.Label5.Text = "Frequenz ν:"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(7, 20)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(77, 13)
        Me.Label4.TabIndex = 7
        Me.Label4.Text = "Wellenlänge λ:"
        '
        'pbSingle
        '
        Me.pbSingle.Location = New System.Drawing.Point(538, 0)
        Me.pbSingle.Name = "pbSingle"
        Me.pbSingle.Origin = CType(resources.GetObject("pbSingle.Origin"), System.Drawing.PointF)
        Me.pbSingle.ScaledSize = New System.Drawing.SizeF(1000.0!, 2005.0!)
        Me.pbSingle.Size = New System.Drawing.Size(300, 600)
        Me.pbSingle.TabIndex = 4
        Me.pbSingle.TabStop = False
        '
        'pbDirectivity
        '
        Me.pbDirectivity.Location = New System.Drawing.Point(332, 400)
        Me.pbDirectivity.Name = "pbDirectivity"
        Me.pbDirectivity.Origin = CType(resources.GetObject("pbDirectivity.Origin"), System.Drawing.PointF)
        Me.pbDirectivity.ScaledSize = New System.Drawing.SizeF(500.0!, 502.0!)
        Me.pbDirectivity.Size = New System.Drawing.Size(200, 201)
        Me.pbDirectivity.TabIndex = 3
        Me.pbDirectivity.TabStop = False
        '
        'pbWorld
        '
        Me.pbWorld.Location = New System.Drawing.Point(26, 0)
        Me.pbWorld.Name = "pbWorld"
        Me.pbWorld.Origin = CType(resources.GetObject("pbWorld.Origin"), System.Drawing.PointF)
        Me.pbWorld.ScaledSize = New System.Drawing.SizeF(1000.0!, 2005.0!)
        Me.pbWorld.Size = New System.Drawing.Size(300, 600)
        Me.pbWorld.TabIndex = 0
        Me.pbWorld.TabStop = False
        '
        'pbDirectiveSingle
        '
        Me.pbDirectiveSingle.Location = New System.Drawing.Point(846, 400)
        Me.pbDirectiveSingle.Name = "pbDirectiveSingle"
        Me.pbDirectiveSingle.Origin = CType(resources.GetObject("pbDirectiveSingle.Origin"), System.Drawing.PointF)
        Me.pbDirectiveSingle.ScaledSize = New System.Drawing.SizeF(500.0!, 502.0!)
        Me.pbDirectiveSingle.Size = New System.Drawing.Size(200, 201)
        Me.pbDirectiveSingle.TabIndex = 5
        Me.pbDirectiveSingle.TabStop = False
        '
        'vsDistance
        '
        Me.vsDistance.Location = New System.Drawing.Point(0, -16)
        Me.vsDistance.Maximum = 210
        Me.vsDistance.Name = "vsDistance"
        Me.vsDistance.Size = New System.Drawing.Size(17, 632)
        Me.vsDistance.TabIndex = 6
        Me.vsDistance.Value = 50
        '
        'Panel1
        '
        Me.Panel1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel1.Controls.Add(Me.vsDistance)
        Me.Panel1.Location = New System.Drawing.Point(1, 0)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(19, 600)
        Me.Panel1.TabIndex = 7
        '
        'lblDistance
        '
        Me.lblDistance.AutoSize = True
        Me.lblDistance.Location = New System.Drawing.Point(332, 400)
        Me.lblDistance.Name = "lblDistance"
        Me.lblDistance.Size = New System.Drawing.Size(59, 13)
        Me.lblDistance.TabIndex = 8
        Me.lblDistance.Text = "lblDistance"
        '
        'Form1
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1058, 601)
        Me.Controls.Add(Me.lblDistance)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.pbSingle)
        Me.Controls.Add(Me.pbDirectivity)
        Me.Controls.Add(Me.pbWorld)
        Me.Controls.Add(Me.pbDirectiveSingle)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.Name = "Form1"
        Me.Text = "Phased Array Simulation"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        CType(Me.nuPhaseShift, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.nuDistance, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.nuTransmitterCount, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pbSingle, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pbDirectivity, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pbWorld, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pbDirectiveSingle, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel1.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents pbWorld As PhasedArray.CalmevioScaledPictureBox
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents pbDirectivity As PhasedArray.CalmevioScaledPictureBox
    Friend WithEvents pbSingle As PhasedArray.CalmevioScaledPictureBox
    Friend WithEvents pbDirectiveSingle As PhasedArray.CalmevioScaledPictureBox
    Friend WithEvents vsDistance As System.Windows.Forms.VScrollBar
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents lblDistance As System.Windows.Forms.Label
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents nuPhaseShift As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents nuDistance As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents nuTransmitterCount As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents lblRichtungswinkel As System.Windows.Forms.Label
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents Label14 As System.Windows.Forms.Label
    Friend WithEvents Label15 As System.Windows.Forms.Label
    Friend WithEvents lblTimeShift As System.Windows.Forms.Label

End Class
