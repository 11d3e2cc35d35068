<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class PushReplication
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
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(PushReplication))
        Me.ButtonPrepareReplication = New System.Windows.Forms.Button()
        Me.ButtonRunReplication = New System.Windows.Forms.Button()
        Me.TimerRunner = New System.Windows.Forms.Timer(Me.components)
        Me.TextBoxLog = New System.Windows.Forms.TextBox()
        Me.TextBoxKundennameDatenbank = New System.Windows.Forms.TextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.btnUpgrade = New System.Windows.Forms.Button()
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
        Me.LabelStatus = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.lblStatus = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.btnStart = New System.Windows.Forms.Button()
        Me.btnStopMySQL = New System.Windows.Forms.Button()
        Me.TableLayoutPanel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'ButtonPrepareReplication
        '
        Me.ButtonPrepareReplication.Location = New System.Drawing.Point(166, 65)
        Me.ButtonPrepareReplication.Margin = New System.Windows.Forms.Padding(4)
        Me.ButtonPrepareReplication.Name = "ButtonPrepareReplication"
        Me.ButtonPrepareReplication.Size = New System.Drawing.Size(154, 54)
        Me.ButtonPrepareReplication.TabIndex = 0
        Me.ButtonPrepareReplication.Text = "Prepare Replication"
        Me.ButtonPrepareReplication.UseVisualStyleBackColor = True
        '
        'ButtonRunReplication
        '
        Me.ButtonRunReplication.Location = New System.Drawing.Point(328, 65)
        Me.ButtonRunReplication.Margin = New System.Windows.Forms.Padding(4)
        Me.ButtonRunReplication.Name = "ButtonRunReplication"
        Me.ButtonRunReplication.Size = New System.Drawing.Size(154, 54)
        Me.ButtonRunReplication.TabIndex = 1
        Me.ButtonRunReplication.Text = "Run Replication"
        Me.ButtonRunReplication.UseVisualStyleBackColor = True
        '
        'TimerRunner
        '
        Me.TimerRunner.Interval = 10000
        '
        'TextBoxLog
        '
        Me.TextBoxLog.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TextBoxLog.Location = New System.Drawing.Point(16, 145)
        Me.TextBoxLog.Margin = New System.Windows.Forms.Padding(4)
        Me.TextBoxLog.Multiline = True
        Me.TextBoxLog.Name = "TextBoxLog"
        Me.TextBoxLog.ScrollBars = System.Windows.Forms.ScrollBars.Both
        Me.TextBoxLog.Size = New System.Drawing.Size(975, 400)
        Me.TextBoxLog.TabIndex = 2
        Me.TextBoxLog.Text = resources.GetString("TextBoxLog.Text")
        '
        'TextBoxKundennameDatenbank
        '
        Me.TextBoxKundennameDatenbank.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TextBoxKundennameDatenbank.Location = New System.Drawing.Point(4, 65)
        Me.TextBoxKundennameDatenbank.Margin = New System.Windows.Forms.Padding(4)
        Me.TextBoxKundennameDatenbank.Name = "TextBoxKundennameDatenbank"
        Me.TextBoxKundennameDatenbank.Size = New System.Drawing.Size(154, 22)
        Me.TextBoxKundennameDatenbank.TabIndex = 3
        Me.TextBoxKundennameDatenbank.Text = "testkunde"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(4, 0)
        Me.Label1.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(120, 32)
        Me.Label1.TabIndex = 4
        Me.Label1.Text = "Kundendatenbank Name"
        '
        'btnUpgrade
        '
        Me.btnUpgrade.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.btnUpgrade.Location = New System.Drawing.Point(652, 65)
        Me.btnUpgrade.Margin = New System.Windows.Forms.Padding(4)
        Me.btnUpgrade.Name = "btnUpgrade"
        Me.btnUpgrade.Size = New System.Drawing.Size(154, 54)
        Me.btnUpgrade.TabIndex = 5
        Me.btnUpgrade.Text = "Installiere MySql 5.7"
        Me.btnUpgrade.UseVisualStyleBackColor = False
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TableLayoutPanel1.ColumnCount = 6
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 16.66667!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 16.66667!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 16.66667!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 16.66667!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 16.66667!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 16.66667!))
        Me.TableLayoutPanel1.Controls.Add(Me.LabelStatus, 3, 1)
        Me.TableLayoutPanel1.Controls.Add(Me.TextBoxKundennameDatenbank, 0, 1)
        Me.TableLayoutPanel1.Controls.Add(Me.btnUpgrade, 4, 1)
        Me.TableLayoutPanel1.Controls.Add(Me.Label1, 0, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.ButtonPrepareReplication, 1, 1)
        Me.TableLayoutPanel1.Controls.Add(Me.ButtonRunReplication, 2, 1)
        Me.TableLayoutPanel1.Controls.Add(Me.Label2, 1, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.Label3, 2, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.lblStatus, 3, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.Label5, 4, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.btnStart, 5, 1)
        Me.TableLayoutPanel1.Controls.Add(Me.btnStopMySQL, 5, 0)
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(16, 15)
        Me.TableLayoutPanel1.Margin = New System.Windows.Forms.Padding(4)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 2
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(976, 123)
        Me.TableLayoutPanel1.TabIndex = 6
        '
        'LabelStatus
        '
        Me.LabelStatus.AutoSize = True
        Me.LabelStatus.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelStatus.Location = New System.Drawing.Point(490, 61)
        Me.LabelStatus.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.LabelStatus.Name = "LabelStatus"
        Me.LabelStatus.Size = New System.Drawing.Size(67, 13)
        Me.LabelStatus.TabIndex = 10
        Me.LabelStatus.Text = "unbekannt"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(166, 0)
        Me.Label2.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(141, 48)
        Me.Label2.TabIndex = 6
        Me.Label2.Text = "Die lokale MySQL DB wird auf replikation.example exportiert "
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(328, 0)
        Me.Label3.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(137, 32)
        Me.Label3.TabIndex = 7
        Me.Label3.Text = "Einmalig die Push Replikation ausführen"
        '
        'lblStatus
        '
        Me.lblStatus.AutoSize = True
        Me.lblStatus.Location = New System.Drawing.Point(490, 0)
        Me.lblStatus.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblStatus.Name = "lblStatus"
        Me.lblStatus.Size = New System.Drawing.Size(116, 16)
        Me.lblStatus.TabIndex = 8
        Me.lblStatus.Text = "Status Replikation"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(652, 0)
        Me.Label5.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(128, 61)
        Me.Label5.TabIndex = 9
        Me.Label5.Text = "Neue MySQL 5.1.73 installieren. Mysqld Process zuerst beenden."
        '
        'btnStart
        '
        Me.btnStart.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.btnStart.Dock = System.Windows.Forms.DockStyle.Fill
        Me.btnStart.Location = New System.Drawing.Point(814, 65)
        Me.btnStart.Margin = New System.Windows.Forms.Padding(4)
        Me.btnStart.Name = "btnStart"
        Me.btnStart.Size = New System.Drawing.Size(158, 54)
        Me.btnStart.TabIndex = 11
        Me.btnStart.Text = "Start MySql 5.7"
        Me.btnStart.UseVisualStyleBackColor = False
        '
        'btnStopMySQL
        '
        Me.btnStopMySQL.BackColor = System.Drawing.Color.MistyRose
        Me.btnStopMySQL.Dock = System.Windows.Forms.DockStyle.Fill
        Me.btnStopMySQL.Location = New System.Drawing.Point(814, 4)
        Me.btnStopMySQL.Margin = New System.Windows.Forms.Padding(4)
        Me.btnStopMySQL.Name = "btnStopMySQL"
        Me.btnStopMySQL.Size = New System.Drawing.Size(158, 53)
        Me.btnStopMySQL.TabIndex = 12
        Me.btnStopMySQL.Text = "Stop MySQL 5.1"
        Me.btnStopMySQL.UseVisualStyleBackColor = False
        '
        'PushReplication
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1008, 561)
        Me.Controls.Add(Me.TableLayoutPanel1)
        Me.Controls.Add(Me.TextBoxLog)
        Me.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Margin = New System.Windows.Forms.Padding(4)
        Me.Name = "PushReplication"
        Me.Text = "IntraSell Replication Manager, V. 2025.12.26"
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.TableLayoutPanel1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents ButtonPrepareReplication As Button
    Friend WithEvents ButtonRunReplication As Button
    Friend WithEvents TimerRunner As Timer
    Friend WithEvents TextBoxLog As TextBox
    Friend WithEvents TextBoxKundennameDatenbank As TextBox
    Friend WithEvents Label1 As Label
    Friend WithEvents btnUpgrade As Button
    Friend WithEvents TableLayoutPanel1 As TableLayoutPanel
    Friend WithEvents Label2 As Label
    Friend WithEvents Label3 As Label
    Friend WithEvents lblStatus As Label
    Friend WithEvents Label5 As Label
    Friend WithEvents LabelStatus As Label
    Friend WithEvents btnStart As Button
    Friend WithEvents btnStopMySQL As Button
End Class
