Partial Class frmPrincipal
    Inherits System.Windows.Forms.Form

    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmPrincipal))
        Dim DataGridViewCellStyle5 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle6 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle7 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Me.StatusStrip = New System.Windows.Forms.StatusStrip()
        Me.ToolStripCanal = New System.Windows.Forms.ToolStripStatusLabel()
        Me.ToolStripServerLabel = New System.Windows.Forms.ToolStripStatusLabel()
        Me.ToolStripServerName = New System.Windows.Forms.ToolStripStatusLabel()
        Me.ToolStripBdLabel = New System.Windows.Forms.ToolStripStatusLabel()
        Me.ToolStripBdName = New System.Windows.Forms.ToolStripStatusLabel()
        Me.ToolStripEmpresaName = New System.Windows.Forms.ToolStripStatusLabel()
        Me.ToolStripSerialLabel = New System.Windows.Forms.ToolStripStatusLabel()
        Me.ToolStripSerialName = New System.Windows.Forms.ToolStripStatusLabel()
        Me.ToolStripDiasLabel = New System.Windows.Forms.ToolStripStatusLabel()
        Me.ToolStripDiasName = New System.Windows.Forms.ToolStripStatusLabel()
        Me.ToolStripStatusLabel2 = New System.Windows.Forms.ToolStripStatusLabel()
        Me.ToolStripStatusLabel3 = New System.Windows.Forms.ToolStripStatusLabel()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.DataGridView1 = New System.Windows.Forms.DataGridView()
        Me.Id = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Descripcion = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Fecha = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.PictureBox1 = New System.Windows.Forms.PictureBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.lblEstado = New System.Windows.Forms.Label()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.cmdSincronizar = New System.Windows.Forms.Button()
        Me.cmdLimpiar = New System.Windows.Forms.Button()
        Me.cmdStop = New System.Windows.Forms.Button()
        Me.cmdPlay = New System.Windows.Forms.Button()
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.MenuStrip1 = New System.Windows.Forms.MenuStrip()
        Me.mnuSalir = New System.Windows.Forms.ToolStripMenuItem()
        Me.lblDominio = New System.Windows.Forms.LinkLabel()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.ProgressBar1 = New System.Windows.Forms.ProgressBar()
        Me.StatusStrip.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        CType(Me.DataGridView1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox2.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.MenuStrip1.SuspendLayout()
        Me.SuspendLayout()
        '
        'StatusStrip
        '
        Me.StatusStrip.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripCanal, Me.ToolStripServerLabel, Me.ToolStripServerName, Me.ToolStripBdLabel, Me.ToolStripBdName, Me.ToolStripEmpresaName, Me.ToolStripSerialLabel, Me.ToolStripSerialName, Me.ToolStripDiasLabel, Me.ToolStripDiasName, Me.ToolStripStatusLabel2, Me.ToolStripStatusLabel3})
        Me.StatusStrip.Location = New System.Drawing.Point(0, 399)
        Me.StatusStrip.Name = "StatusStrip"
        Me.StatusStrip.Size = New System.Drawing.Size(758, 22)
        Me.StatusStrip.TabIndex = 8
        Me.StatusStrip.Text = "StatusStrip"
        '
        'ToolStripCanal
        '
        Me.ToolStripCanal.Name = "ToolStripCanal"
        Me.ToolStripCanal.Size = New System.Drawing.Size(0, 17)
        '
        'ToolStripServerLabel
        '
        Me.ToolStripServerLabel.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ToolStripServerLabel.Image = CType(resources.GetObject("ToolStripServerLabel.Image"), System.Drawing.Image)
        Me.ToolStripServerLabel.Name = "ToolStripServerLabel"
        Me.ToolStripServerLabel.Size = New System.Drawing.Size(64, 17)
        Me.ToolStripServerLabel.Text = "Server:"
        '
        'ToolStripServerName
        '
        Me.ToolStripServerName.Name = "ToolStripServerName"
        Me.ToolStripServerName.Size = New System.Drawing.Size(0, 17)
        '
        'ToolStripBdLabel
        '
        Me.ToolStripBdLabel.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ToolStripBdLabel.Image = CType(resources.GetObject("ToolStripBdLabel.Image"), System.Drawing.Image)
        Me.ToolStripBdLabel.Name = "ToolStripBdLabel"
        Me.ToolStripBdLabel.Size = New System.Drawing.Size(104, 17)
        Me.ToolStripBdLabel.Text = "Base de Datos:"
        '
        'ToolStripBdName
        '
        Me.ToolStripBdName.Name = "ToolStripBdName"
        Me.ToolStripBdName.Size = New System.Drawing.Size(0, 17)
        '
        'ToolStripEmpresaName
        '
        Me.ToolStripEmpresaName.Name = "ToolStripEmpresaName"
        Me.ToolStripEmpresaName.Size = New System.Drawing.Size(0, 17)
        '
        'ToolStripSerialLabel
        '
        Me.ToolStripSerialLabel.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ToolStripSerialLabel.Image = CType(resources.GetObject("ToolStripSerialLabel.Image"), System.Drawing.Image)
        Me.ToolStripSerialLabel.Name = "ToolStripSerialLabel"
        Me.ToolStripSerialLabel.Size = New System.Drawing.Size(57, 17)
        Me.ToolStripSerialLabel.Text = "Serial:"
        '
        'ToolStripSerialName
        '
        Me.ToolStripSerialName.Name = "ToolStripSerialName"
        Me.ToolStripSerialName.Size = New System.Drawing.Size(0, 17)
        '
        'ToolStripDiasLabel
        '
        Me.ToolStripDiasLabel.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ToolStripDiasLabel.Image = CType(resources.GetObject("ToolStripDiasLabel.Image"), System.Drawing.Image)
        Me.ToolStripDiasLabel.Name = "ToolStripDiasLabel"
        Me.ToolStripDiasLabel.Size = New System.Drawing.Size(49, 17)
        Me.ToolStripDiasLabel.Text = "Días:"
        '
        'ToolStripDiasName
        '
        Me.ToolStripDiasName.Font = New System.Drawing.Font("Segoe UI", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ToolStripDiasName.Name = "ToolStripDiasName"
        Me.ToolStripDiasName.Size = New System.Drawing.Size(0, 17)
        '
        'ToolStripStatusLabel2
        '
        Me.ToolStripStatusLabel2.Name = "ToolStripStatusLabel2"
        Me.ToolStripStatusLabel2.Size = New System.Drawing.Size(0, 17)
        '
        'ToolStripStatusLabel3
        '
        Me.ToolStripStatusLabel3.BackColor = System.Drawing.Color.Red
        Me.ToolStripStatusLabel3.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Bold)
        Me.ToolStripStatusLabel3.ForeColor = System.Drawing.Color.White
        Me.ToolStripStatusLabel3.Name = "ToolStripStatusLabel3"
        Me.ToolStripStatusLabel3.Size = New System.Drawing.Size(156, 17)
        Me.ToolStripStatusLabel3.Text = "Versión Beta NO Comercial"
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.DataGridView1)
        Me.GroupBox1.Location = New System.Drawing.Point(12, 162)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(734, 232)
        Me.GroupBox1.TabIndex = 9
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Proceso en Linea"
        '
        'DataGridView1
        '
        Me.DataGridView1.AllowUserToAddRows = False
        Me.DataGridView1.AllowUserToDeleteRows = False
        Me.DataGridView1.BackgroundColor = System.Drawing.SystemColors.Control
        Me.DataGridView1.ColumnHeadersBorderStyle = System.Windows.Forms.DataGridViewHeaderBorderStyle.[Single]
        Me.DataGridView1.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DataGridView1.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.Id, Me.Descripcion, Me.Fecha})
        Me.DataGridView1.Cursor = System.Windows.Forms.Cursors.Hand
        Me.DataGridView1.Location = New System.Drawing.Point(6, 17)
        Me.DataGridView1.Name = "DataGridView1"
        Me.DataGridView1.ReadOnly = True
        Me.DataGridView1.RowHeadersVisible = False
        Me.DataGridView1.Size = New System.Drawing.Size(722, 211)
        Me.DataGridView1.TabIndex = 0
        '
        'Id
        '
        DataGridViewCellStyle5.BackColor = System.Drawing.Color.Black
        DataGridViewCellStyle5.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle5.ForeColor = System.Drawing.Color.Lime
        Me.Id.DefaultCellStyle = DataGridViewCellStyle5
        Me.Id.HeaderText = "#"
        Me.Id.Name = "Id"
        Me.Id.ReadOnly = True
        Me.Id.Width = 50
        '
        'Descripcion
        '
        DataGridViewCellStyle6.BackColor = System.Drawing.Color.Black
        DataGridViewCellStyle6.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle6.ForeColor = System.Drawing.Color.Lime
        Me.Descripcion.DefaultCellStyle = DataGridViewCellStyle6
        Me.Descripcion.HeaderText = "Descripción"
        Me.Descripcion.Name = "Descripcion"
        Me.Descripcion.ReadOnly = True
        Me.Descripcion.Width = 450
        '
        'Fecha
        '
        DataGridViewCellStyle7.BackColor = System.Drawing.Color.Black
        DataGridViewCellStyle7.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle7.ForeColor = System.Drawing.Color.Lime
        Me.Fecha.DefaultCellStyle = DataGridViewCellStyle7
        Me.Fecha.HeaderText = "Fecha / Hora"
        Me.Fecha.Name = "Fecha"
        Me.Fecha.ReadOnly = True
        Me.Fecha.Width = 200
        '
        'PictureBox1
        '
        Me.PictureBox1.Image = CType(resources.GetObject("PictureBox1.Image"), System.Drawing.Image)
        Me.PictureBox1.Location = New System.Drawing.Point(12, 28)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(100, 100)
        Me.PictureBox1.TabIndex = 10
        Me.PictureBox1.TabStop = False
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(246, 29)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(299, 20)
        Me.Label1.TabIndex = 11
        Me.Label1.Text = "Monitor de Procesos IxbeLio V2"
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.lblEstado)
        Me.GroupBox2.Location = New System.Drawing.Point(133, 52)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(263, 76)
        Me.GroupBox2.TabIndex = 12
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Estado"
        '
        'lblEstado
        '
        Me.lblEstado.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblEstado.ForeColor = System.Drawing.Color.Green
        Me.lblEstado.Location = New System.Drawing.Point(6, 18)
        Me.lblEstado.Name = "lblEstado"
        Me.lblEstado.Size = New System.Drawing.Size(251, 51)
        Me.lblEstado.TabIndex = 2
        Me.lblEstado.Text = "CONECTADO"
        Me.lblEstado.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.ProgressBar1)
        Me.GroupBox3.Controls.Add(Me.cmdSincronizar)
        Me.GroupBox3.Controls.Add(Me.cmdLimpiar)
        Me.GroupBox3.Controls.Add(Me.cmdStop)
        Me.GroupBox3.Controls.Add(Me.cmdPlay)
        Me.GroupBox3.Location = New System.Drawing.Point(402, 52)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(344, 76)
        Me.GroupBox3.TabIndex = 13
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "Control"
        '
        'cmdSincronizar
        '
        Me.cmdSincronizar.AccessibleName = ""
        Me.cmdSincronizar.Cursor = System.Windows.Forms.Cursors.Hand
        Me.cmdSincronizar.Image = CType(resources.GetObject("cmdSincronizar.Image"), System.Drawing.Image)
        Me.cmdSincronizar.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.cmdSincronizar.Location = New System.Drawing.Point(6, 16)
        Me.cmdSincronizar.Name = "cmdSincronizar"
        Me.cmdSincronizar.Size = New System.Drawing.Size(148, 39)
        Me.cmdSincronizar.TabIndex = 58
        Me.cmdSincronizar.Tag = ""
        Me.cmdSincronizar.Text = "Sincronizar Maestros"
        Me.cmdSincronizar.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.cmdSincronizar.UseVisualStyleBackColor = True
        '
        'cmdLimpiar
        '
        Me.cmdLimpiar.AccessibleName = ""
        Me.cmdLimpiar.Cursor = System.Windows.Forms.Cursors.Hand
        Me.cmdLimpiar.Image = CType(resources.GetObject("cmdLimpiar.Image"), System.Drawing.Image)
        Me.cmdLimpiar.Location = New System.Drawing.Point(197, 16)
        Me.cmdLimpiar.Name = "cmdLimpiar"
        Me.cmdLimpiar.Size = New System.Drawing.Size(45, 39)
        Me.cmdLimpiar.TabIndex = 57
        Me.cmdLimpiar.Tag = ""
        Me.cmdLimpiar.UseVisualStyleBackColor = True
        '
        'cmdStop
        '
        Me.cmdStop.Cursor = System.Windows.Forms.Cursors.Hand
        Me.cmdStop.Image = CType(resources.GetObject("cmdStop.Image"), System.Drawing.Image)
        Me.cmdStop.Location = New System.Drawing.Point(293, 16)
        Me.cmdStop.Name = "cmdStop"
        Me.cmdStop.Size = New System.Drawing.Size(45, 39)
        Me.cmdStop.TabIndex = 56
        Me.cmdStop.UseVisualStyleBackColor = True
        '
        'cmdPlay
        '
        Me.cmdPlay.Cursor = System.Windows.Forms.Cursors.Hand
        Me.cmdPlay.Image = CType(resources.GetObject("cmdPlay.Image"), System.Drawing.Image)
        Me.cmdPlay.Location = New System.Drawing.Point(245, 16)
        Me.cmdPlay.Name = "cmdPlay"
        Me.cmdPlay.Size = New System.Drawing.Size(45, 39)
        Me.cmdPlay.TabIndex = 55
        Me.cmdPlay.UseVisualStyleBackColor = True
        '
        'Timer1
        '
        Me.Timer1.Enabled = False
        Me.Timer1.Interval = 5000
        '
        'MenuStrip1
        '
        Me.MenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuSalir})
        Me.MenuStrip1.Location = New System.Drawing.Point(0, 0)
        Me.MenuStrip1.Name = "MenuStrip1"
        Me.MenuStrip1.Size = New System.Drawing.Size(758, 24)
        Me.MenuStrip1.TabIndex = 14
        Me.MenuStrip1.Text = "MenuStrip1"
        '
        'mnuSalir
        '
        Me.mnuSalir.Image = CType(resources.GetObject("mnuSalir.Image"), System.Drawing.Image)
        Me.mnuSalir.Name = "mnuSalir"
        Me.mnuSalir.Size = New System.Drawing.Size(57, 20)
        Me.mnuSalir.Text = "Salir"
        '
        'lblDominio
        '
        Me.lblDominio.Cursor = System.Windows.Forms.Cursors.Hand
        Me.lblDominio.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblDominio.Location = New System.Drawing.Point(12, 131)
        Me.lblDominio.Name = "lblDominio"
        Me.lblDominio.Size = New System.Drawing.Size(734, 31)
        Me.lblDominio.TabIndex = 1
        Me.lblDominio.TabStop = True
        Me.lblDominio.Text = "https://portal.example"
        Me.lblDominio.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label5.ForeColor = System.Drawing.Color.Brown
        Me.Label5.Location = New System.Drawing.Point(592, 33)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(154, 14)
        Me.Label5.TabIndex = 74
        Me.Label5.Text = "Revisión al 03/04/2025"
        '
        'ProgressBar1
        '
        Me.ProgressBar1.Location = New System.Drawing.Point(5, 58)
        Me.ProgressBar1.Name = "ProgressBar1"
        Me.ProgressBar1.Size = New System.Drawing.Size(335, 12)
        Me.ProgressBar1.TabIndex = 61
        '
        'frmPrincipal
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.White
        Me.ClientSize = New System.Drawing.Size(758, 421)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.lblDominio)
        Me.Controls.Add(Me.MenuStrip1)
        Me.Controls.Add(Me.GroupBox3)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.PictureBox1)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.StatusStrip)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmPrincipal"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Monitor IxbeLio"
        Me.StatusStrip.ResumeLayout(False)
        Me.StatusStrip.PerformLayout()
        Me.GroupBox1.ResumeLayout(False)
        CType(Me.DataGridView1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox3.ResumeLayout(False)
        Me.MenuStrip1.ResumeLayout(False)
        Me.MenuStrip1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents Fecha As DataGridViewTextBoxColumn
    Friend WithEvents Timer1 As Timer
    Friend WithEvents MenuStrip1 As MenuStrip
    Friend WithEvents mnuSalir As ToolStripMenuItem
    Friend WithEvents StatusStrip As StatusStrip
    Friend WithEvents ToolStripCanal As ToolStripStatusLabel
    Friend WithEvents ToolStripServerLabel As ToolStripStatusLabel
    Friend WithEvents ToolStripServerName As ToolStripStatusLabel
    Friend WithEvents ToolStripBdLabel As ToolStripStatusLabel
    Friend WithEvents ToolStripBdName As ToolStripStatusLabel
    Friend WithEvents ToolStripEmpresaName As ToolStripStatusLabel
    Friend WithEvents ToolStripSerialLabel As ToolStripStatusLabel
    Friend WithEvents ToolStripSerialName As ToolStripStatusLabel
    Friend WithEvents ToolStripDiasLabel As ToolStripStatusLabel
    Friend WithEvents ToolStripDiasName As ToolStripStatusLabel
    Friend WithEvents ToolStripStatusLabel2 As ToolStripStatusLabel
    Friend WithEvents ToolStripStatusLabel3 As ToolStripStatusLabel
    Friend WithEvents GroupBox1 As GroupBox
    Friend WithEvents DataGridView1 As DataGridView
    Friend WithEvents PictureBox1 As PictureBox
    Friend WithEvents Label1 As Label
    Friend WithEvents GroupBox2 As GroupBox
    Friend WithEvents lblEstado As Label
    Friend WithEvents GroupBox3 As GroupBox
    Friend WithEvents cmdLimpiar As Button
    Friend WithEvents cmdStop As Button
    Friend WithEvents cmdPlay As Button
    Friend WithEvents Id As DataGridViewTextBoxColumn
    Friend WithEvents Descripcion As DataGridViewTextBoxColumn
    Friend WithEvents cmdSincronizar As Button
    Friend WithEvents lblDominio As LinkLabel
    Friend WithEvents Label5 As Label
    Friend WithEvents ProgressBar1 As ProgressBar
End Class
