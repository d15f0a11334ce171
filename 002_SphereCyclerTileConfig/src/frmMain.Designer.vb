<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmMain
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmMain))
        Me.pStreeched = New System.Windows.Forms.PictureBox
        Me.pTitled = New System.Windows.Forms.PictureBox
        Me.pCentered = New System.Windows.Forms.PictureBox
        Me.rdStreeched = New System.Windows.Forms.RadioButton
        Me.Label1 = New System.Windows.Forms.Label
        Me.rdTitled = New System.Windows.Forms.RadioButton
        Me.rdCentered = New System.Windows.Forms.RadioButton
        Me.cmdCancelar = New System.Windows.Forms.Button
        Me.cmdOK = New System.Windows.Forms.Button
        Me.cmdAplicar = New System.Windows.Forms.Button
        CType(Me.pStreeched, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pTitled, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pCentered, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'pStreeched
        '
        Me.pStreeched.Cursor = System.Windows.Forms.Cursors.Hand
        Me.pStreeched.Image = CType(resources.GetObject("pStreeched.Image"), System.Drawing.Image)
        Me.pStreeched.Location = New System.Drawing.Point(14, 64)
        Me.pStreeched.Name = "pStreeched"
        Me.pStreeched.Size = New System.Drawing.Size(140, 128)
        Me.pStreeched.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.pStreeched.TabIndex = 0
        Me.pStreeched.TabStop = False
        '
        'pTitled
        '
        Me.pTitled.Cursor = System.Windows.Forms.Cursors.Hand
        Me.pTitled.Image = CType(resources.GetObject("pTitled.Image"), System.Drawing.Image)
        Me.pTitled.Location = New System.Drawing.Point(160, 64)
        Me.pTitled.Name = "pTitled"
        Me.pTitled.Size = New System.Drawing.Size(140, 128)
        Me.pTitled.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.pTitled.TabIndex = 0
        Me.pTitled.TabStop = False
        '
        'pCentered
        '
        Me.pCentered.Cursor = System.Windows.Forms.Cursors.Hand
        Me.pCentered.Image = CType(resources.GetObject("pCentered.Image"), System.Drawing.Image)
        Me.pCentered.Location = New System.Drawing.Point(306, 64)
        Me.pCentered.Name = "pCentered"
        Me.pCentered.Size = New System.Drawing.Size(140, 128)
        Me.pCentered.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.pCentered.TabIndex = 0
        Me.pCentered.TabStop = False
        '
        'rdStreeched
        '
        Me.rdStreeched.AutoSize = True
        Me.rdStreeched.Location = New System.Drawing.Point(14, 41)
        Me.rdStreeched.Name = "rdStreeched"
        Me.rdStreeched.Size = New System.Drawing.Size(77, 17)
        Me.rdStreeched.TabIndex = 1
        Me.rdStreeched.TabStop = True
        Me.rdStreeched.Text = "E&xtendido"
        Me.rdStreeched.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(4, 9)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(263, 13)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Escolha como o papel de parede deve ser exibido:"
        '
        'rdTitled
        '
        Me.rdTitled.AutoSize = True
        Me.rdTitled.Location = New System.Drawing.Point(160, 41)
        Me.rdTitled.Name = "rdTitled"
        Me.rdTitled.Size = New System.Drawing.Size(85, 17)
        Me.rdTitled.TabIndex = 2
        Me.rdTitled.TabStop = True
        Me.rdTitled.Text = "&Lado a lado"
        Me.rdTitled.UseVisualStyleBackColor = True
        '
        'rdCentered
        '
        Me.rdCentered.AutoSize = True
        Me.rdCentered.Location = New System.Drawing.Point(306, 41)
        Me.rdCentered.Name = "rdCentered"
        Me.rdCentered.Size = New System.Drawing.Size(90, 17)
        Me.rdCentered.TabIndex = 3
        Me.rdCentered.TabStop = True
        Me.rdCentered.Text = "&Centralizado"
        Me.rdCentered.UseVisualStyleBackColor = True
        '
        'cmdCancelar
        '
        Me.cmdCancelar.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdCancelar.Location = New System.Drawing.Point(226, 207)
        Me.cmdCancelar.Name = "cmdCancelar"
        Me.cmdCancelar.Size = New System.Drawing.Size(111, 31)
        Me.cmdCancelar.TabIndex = 5
        Me.cmdCancelar.Text = "Cancela&r"
        Me.cmdCancelar.UseVisualStyleBackColor = True
        '
        'cmdOK
        '
        Me.cmdOK.Location = New System.Drawing.Point(109, 207)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.Size = New System.Drawing.Size(111, 31)
        Me.cmdOK.TabIndex = 4
        Me.cmdOK.Text = "&OK"
        Me.cmdOK.UseVisualStyleBackColor = True
        '
        'cmdAplicar
        '
        Me.cmdAplicar.Location = New System.Drawing.Point(343, 207)
        Me.cmdAplicar.Name = "cmdAplicar"
        Me.cmdAplicar.Size = New System.Drawing.Size(103, 31)
        Me.cmdAplicar.TabIndex = 6
        Me.cmdAplicar.Text = "&Aplicar"
        Me.cmdAplicar.UseVisualStyleBackColor = True
        '
        'frmMain
        '
        Me.AcceptButton = Me.cmdOK
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.cmdCancelar
        Me.ClientSize = New System.Drawing.Size(458, 250)
        Me.Controls.Add(Me.cmdAplicar)
        Me.Controls.Add(Me.cmdOK)
        Me.Controls.Add(Me.cmdCancelar)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.rdCentered)
        Me.Controls.Add(Me.rdTitled)
        Me.Controls.Add(Me.rdStreeched)
        Me.Controls.Add(Me.pCentered)
        Me.Controls.Add(Me.pTitled)
        Me.Controls.Add(Me.pStreeched)
        Me.DataBindings.Add(New System.Windows.Forms.Binding("Location", My.MySettings.Default, "Location", True, System.Windows.Forms.DataSourceUpdateMode.OnPropertyChanged))
        Me.Font = New System.Drawing.Font("Segoe UI", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.Location = My.MySettings.Default.Location
        Me.Name = "frmMain"
        Me.Text = "Sphere Cycler for Vista Sidebar"
        CType(Me.pStreeched, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pTitled, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pCentered, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents pStreeched As System.Windows.Forms.PictureBox
    Friend WithEvents pTitled As System.Windows.Forms.PictureBox
    Friend WithEvents pCentered As System.Windows.Forms.PictureBox
    Friend WithEvents rdStreeched As System.Windows.Forms.RadioButton
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents rdTitled As System.Windows.Forms.RadioButton
    Friend WithEvents rdCentered As System.Windows.Forms.RadioButton
    Friend WithEvents cmdCancelar As System.Windows.Forms.Button
    Friend WithEvents cmdOK As System.Windows.Forms.Button
    Friend WithEvents cmdAplicar As System.Windows.Forms.Button

End Class
