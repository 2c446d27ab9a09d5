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
        Me.Button1 = New System.Windows.Forms.Button()
        Me.Button2 = New System.Windows.Forms.Button()
        Me.Button3 = New System.Windows.Forms.Button()
        Me.PainelAccess = New System.Windows.Forms.Panel()
        Me.AccessConfigura = New System.Windows.Forms.Button()
        Me.ACCESSDS = New System.Windows.Forms.TextBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.AccessExec = New System.Windows.Forms.Button()
        Me.ACCEESSQuery = New System.Windows.Forms.TextBox()
        Me.AccessDGV = New System.Windows.Forms.DataGridView()
        Me.PainelSQL = New System.Windows.Forms.Panel()
        Me.SQLConfigura = New System.Windows.Forms.Button()
        Me.SQLPWD = New System.Windows.Forms.TextBox()
        Me.SQLIC = New System.Windows.Forms.TextBox()
        Me.SQLUN = New System.Windows.Forms.TextBox()
        Me.SQLDS = New System.Windows.Forms.TextBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.SQLExec = New System.Windows.Forms.Button()
        Me.SQLQuery = New System.Windows.Forms.TextBox()
        Me.SQLDGV = New System.Windows.Forms.DataGridView()
        Me.PainelSQLCE = New System.Windows.Forms.Panel()
        Me.SQLCEConfigura = New System.Windows.Forms.Button()
        Me.SQLCPWD = New System.Windows.Forms.TextBox()
        Me.SQLCDS = New System.Windows.Forms.TextBox()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.SQLCExec = New System.Windows.Forms.Button()
        Me.SQLCEQuery = New System.Windows.Forms.TextBox()
        Me.SQLCEDGV = New System.Windows.Forms.DataGridView()
        Me.LOG = New System.Windows.Forms.ListBox()
        Me.PainelAccess.SuspendLayout()
        CType(Me.AccessDGV, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.PainelSQL.SuspendLayout()
        CType(Me.SQLDGV, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.PainelSQLCE.SuspendLayout()
        CType(Me.SQLCEDGV, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Button1
        '
        Me.Button1.Location = New System.Drawing.Point(9, 12)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(88, 23)
        Me.Button1.TabIndex = 0
        Me.Button1.Text = "SQL200X"
        Me.Button1.UseVisualStyleBackColor = True
        '
        'Button2
        '
        Me.Button2.Location = New System.Drawing.Point(9, 115)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(88, 23)
        Me.Button2.TabIndex = 1
        Me.Button2.Text = "ACCESS"
        Me.Button2.UseVisualStyleBackColor = True
        '
        'Button3
        '
        Me.Button3.Location = New System.Drawing.Point(9, 218)
        Me.Button3.Name = "Button3"
        Me.Button3.Size = New System.Drawing.Size(88, 23)
        Me.Button3.TabIndex = 2
        Me.Button3.Text = "SQLCOMPACT"
        Me.Button3.UseVisualStyleBackColor = True
        '
        'PainelAccess
        '
        Me.PainelAccess.Controls.Add(Me.AccessConfigura)
        Me.PainelAccess.Controls.Add(Me.ACCESSDS)
        Me.PainelAccess.Controls.Add(Me.Label5)
        Me.PainelAccess.Controls.Add(Me.AccessExec)
        Me.PainelAccess.Controls.Add(Me.ACCEESSQuery)
        Me.PainelAccess.Controls.Add(Me.AccessDGV)
        Me.PainelAccess.Location = New System.Drawing.Point(106, 12)
        Me.PainelAccess.Name = "PainelAccess"
        Me.PainelAccess.Size = New System.Drawing.Size(472, 229)
        Me.PainelAccess.TabIndex = 3
        Me.PainelAccess.Visible = False
        '
        'AccessConfigura
        '
        Me.AccessConfigura.Location = New System.Drawing.Point(6, 45)
        Me.AccessConfigura.Name = "AccessConfigura"
        Me.AccessConfigura.Size = New System.Drawing.Size(100, 28)
        Me.AccessConfigura.TabIndex = 14
        Me.AccessConfigura.Text = "Configura"
        Me.AccessConfigura.UseVisualStyleBackColor = True
        '
        'ACCESSDS
        '
        Me.ACCESSDS.Location = New System.Drawing.Point(6, 19)
        Me.ACCESSDS.Name = "ACCESSDS"
        Me.ACCESSDS.Size = New System.Drawing.Size(100, 20)
        Me.ACCESSDS.TabIndex = 8
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(3, 3)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(64, 13)
        Me.Label5.TabIndex = 10
        Me.Label5.Text = "DataSource"
        '
        'AccessExec
        '
        Me.AccessExec.Location = New System.Drawing.Point(411, 206)
        Me.AccessExec.Name = "AccessExec"
        Me.AccessExec.Size = New System.Drawing.Size(58, 20)
        Me.AccessExec.TabIndex = 5
        Me.AccessExec.Text = "Executar"
        Me.AccessExec.UseVisualStyleBackColor = True
        '
        'ACCEESSQuery
        '
        Me.ACCEESSQuery.Location = New System.Drawing.Point(3, 206)
        Me.ACCEESSQuery.Name = "ACCEESSQuery"
        Me.ACCEESSQuery.Size = New System.Drawing.Size(402, 20)
        Me.ACCEESSQuery.TabIndex = 9
        '
        'AccessDGV
        '
        Me.AccessDGV.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.AccessDGV.Location = New System.Drawing.Point(112, 3)
        Me.AccessDGV.Name = "AccessDGV"
        Me.AccessDGV.Size = New System.Drawing.Size(357, 197)
        Me.AccessDGV.TabIndex = 0
        '
        'PainelSQL
        '
        Me.PainelSQL.Controls.Add(Me.SQLConfigura)
        Me.PainelSQL.Controls.Add(Me.SQLPWD)
        Me.PainelSQL.Controls.Add(Me.SQLIC)
        Me.PainelSQL.Controls.Add(Me.SQLUN)
        Me.PainelSQL.Controls.Add(Me.SQLDS)
        Me.PainelSQL.Controls.Add(Me.Label4)
        Me.PainelSQL.Controls.Add(Me.Label3)
        Me.PainelSQL.Controls.Add(Me.Label2)
        Me.PainelSQL.Controls.Add(Me.Label1)
        Me.PainelSQL.Controls.Add(Me.SQLExec)
        Me.PainelSQL.Controls.Add(Me.SQLQuery)
        Me.PainelSQL.Controls.Add(Me.SQLDGV)
        Me.PainelSQL.Location = New System.Drawing.Point(106, 12)
        Me.PainelSQL.Name = "PainelSQL"
        Me.PainelSQL.Size = New System.Drawing.Size(472, 229)
        Me.PainelSQL.TabIndex = 0
        Me.PainelSQL.Visible = False
        '
        'SQLConfigura
        '
        Me.SQLConfigura.Location = New System.Drawing.Point(6, 162)
        Me.SQLConfigura.Name = "SQLConfigura"
        Me.SQLConfigura.Size = New System.Drawing.Size(100, 28)
        Me.SQLConfigura.TabIndex = 13
        Me.SQLConfigura.Text = "Configura"
        Me.SQLConfigura.UseVisualStyleBackColor = True
        '
        'SQLPWD
        '
        Me.SQLPWD.Location = New System.Drawing.Point(6, 136)
        Me.SQLPWD.Name = "SQLPWD"
        Me.SQLPWD.Size = New System.Drawing.Size(100, 20)
        Me.SQLPWD.TabIndex = 3
        '
        'SQLIC
        '
        Me.SQLIC.Location = New System.Drawing.Point(6, 58)
        Me.SQLIC.Name = "SQLIC"
        Me.SQLIC.Size = New System.Drawing.Size(100, 20)
        Me.SQLIC.TabIndex = 1
        '
        'SQLUN
        '
        Me.SQLUN.Location = New System.Drawing.Point(6, 97)
        Me.SQLUN.Name = "SQLUN"
        Me.SQLUN.Size = New System.Drawing.Size(100, 20)
        Me.SQLUN.TabIndex = 2
        '
        'SQLDS
        '
        Me.SQLDS.Location = New System.Drawing.Point(6, 19)
        Me.SQLDS.Name = "SQLDS"
        Me.SQLDS.Size = New System.Drawing.Size(100, 20)
        Me.SQLDS.TabIndex = 0
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(3, 120)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(53, 13)
        Me.Label4.TabIndex = 8
        Me.Label4.Text = "Password"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(3, 81)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(55, 13)
        Me.Label3.TabIndex = 7
        Me.Label3.Text = "Username"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(3, 42)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(50, 13)
        Me.Label2.TabIndex = 6
        Me.Label2.Text = "NomeBD"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(3, 3)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(64, 13)
        Me.Label1.TabIndex = 5
        Me.Label1.Text = "DataSource"
        '
        'SQLExec
        '
        Me.SQLExec.Location = New System.Drawing.Point(411, 206)
        Me.SQLExec.Name = "SQLExec"
        Me.SQLExec.Size = New System.Drawing.Size(58, 20)
        Me.SQLExec.TabIndex = 4
        Me.SQLExec.Text = "Executar"
        Me.SQLExec.UseVisualStyleBackColor = True
        '
        'SQLQuery
        '
        Me.SQLQuery.Location = New System.Drawing.Point(3, 206)
        Me.SQLQuery.Name = "SQLQuery"
        Me.SQLQuery.Size = New System.Drawing.Size(402, 20)
        Me.SQLQuery.TabIndex = 4
        '
        'SQLDGV
        '
        Me.SQLDGV.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.SQLDGV.Location = New System.Drawing.Point(112, 3)
        Me.SQLDGV.Name = "SQLDGV"
        Me.SQLDGV.Size = New System.Drawing.Size(357, 197)
        Me.SQLDGV.TabIndex = 1
        '
        'PainelSQLCE
        '
        Me.PainelSQLCE.Controls.Add(Me.SQLCEConfigura)
        Me.PainelSQLCE.Controls.Add(Me.SQLCPWD)
        Me.PainelSQLCE.Controls.Add(Me.SQLCDS)
        Me.PainelSQLCE.Controls.Add(Me.Label6)
        Me.PainelSQLCE.Controls.Add(Me.Label7)
        Me.PainelSQLCE.Controls.Add(Me.SQLCExec)
        Me.PainelSQLCE.Controls.Add(Me.SQLCEQuery)
        Me.PainelSQLCE.Controls.Add(Me.SQLCEDGV)
        Me.PainelSQLCE.Location = New System.Drawing.Point(106, 12)
        Me.PainelSQLCE.Name = "PainelSQLCE"
        Me.PainelSQLCE.Size = New System.Drawing.Size(472, 229)
        Me.PainelSQLCE.TabIndex = 0
        Me.PainelSQLCE.Visible = False
        '
        'SQLCEConfigura
        '
        Me.SQLCEConfigura.Location = New System.Drawing.Point(6, 84)
        Me.SQLCEConfigura.Name = "SQLCEConfigura"
        Me.SQLCEConfigura.Size = New System.Drawing.Size(100, 28)
        Me.SQLCEConfigura.TabIndex = 17
        Me.SQLCEConfigura.Text = "Configura"
        Me.SQLCEConfigura.UseVisualStyleBackColor = True
        '
        'SQLCPWD
        '
        Me.SQLCPWD.Location = New System.Drawing.Point(6, 58)
        Me.SQLCPWD.Name = "SQLCPWD"
        Me.SQLCPWD.Size = New System.Drawing.Size(100, 20)
        Me.SQLCPWD.TabIndex = 6
        '
        'SQLCDS
        '
        Me.SQLCDS.Location = New System.Drawing.Point(6, 19)
        Me.SQLCDS.Name = "SQLCDS"
        Me.SQLCDS.Size = New System.Drawing.Size(100, 20)
        Me.SQLCDS.TabIndex = 5
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(3, 42)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(53, 13)
        Me.Label6.TabIndex = 14
        Me.Label6.Text = "Password"
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(3, 3)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(64, 13)
        Me.Label7.TabIndex = 13
        Me.Label7.Text = "DataSource"
        '
        'SQLCExec
        '
        Me.SQLCExec.Location = New System.Drawing.Point(411, 206)
        Me.SQLCExec.Name = "SQLCExec"
        Me.SQLCExec.Size = New System.Drawing.Size(58, 20)
        Me.SQLCExec.TabIndex = 5
        Me.SQLCExec.Text = "Executar"
        Me.SQLCExec.UseVisualStyleBackColor = True
        '
        'SQLCEQuery
        '
        Me.SQLCEQuery.Location = New System.Drawing.Point(3, 206)
        Me.SQLCEQuery.Name = "SQLCEQuery"
        Me.SQLCEQuery.Size = New System.Drawing.Size(402, 20)
        Me.SQLCEQuery.TabIndex = 7
        '
        'SQLCEDGV
        '
        Me.SQLCEDGV.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.SQLCEDGV.Location = New System.Drawing.Point(112, 3)
        Me.SQLCEDGV.Name = "SQLCEDGV"
        Me.SQLCEDGV.Size = New System.Drawing.Size(357, 197)
        Me.SQLCEDGV.TabIndex = 1
        '
        'LOG
        '
        Me.LOG.FormattingEnabled = True
        Me.LOG.Location = New System.Drawing.Point(12, 247)
        Me.LOG.Name = "LOG"
        Me.LOG.Size = New System.Drawing.Size(559, 147)
        Me.LOG.TabIndex = 4
        '
        'Form1
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(583, 400)
        Me.Controls.Add(Me.LOG)
        Me.Controls.Add(Me.Button3)
        Me.Controls.Add(Me.Button2)
        Me.Controls.Add(Me.Button1)
        Me.Controls.Add(Me.PainelAccess)
        Me.Controls.Add(Me.PainelSQL)
        Me.Controls.Add(Me.PainelSQLCE)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.Name = "Form1"
        Me.Text = "Teste para DataGate"
        Me.PainelAccess.ResumeLayout(False)
        Me.PainelAccess.PerformLayout()
        CType(Me.AccessDGV, System.ComponentModel.ISupportInitialize).EndInit()
        Me.PainelSQL.ResumeLayout(False)
        Me.PainelSQL.PerformLayout()
        CType(Me.SQLDGV, System.ComponentModel.ISupportInitialize).EndInit()
        Me.PainelSQLCE.ResumeLayout(False)
        Me.PainelSQLCE.PerformLayout()
        CType(Me.SQLCEDGV, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents Button2 As System.Windows.Forms.Button
    Friend WithEvents Button3 As System.Windows.Forms.Button
    Friend WithEvents PainelAccess As System.Windows.Forms.Panel
    Friend WithEvents AccessDGV As System.Windows.Forms.DataGridView
    Friend WithEvents PainelSQL As System.Windows.Forms.Panel
    Friend WithEvents SQLDGV As System.Windows.Forms.DataGridView
    Friend WithEvents PainelSQLCE As System.Windows.Forms.Panel
    Friend WithEvents SQLCEDGV As System.Windows.Forms.DataGridView
    Friend WithEvents ACCEESSQuery As System.Windows.Forms.TextBox
    Friend WithEvents SQLQuery As System.Windows.Forms.TextBox
    Friend WithEvents SQLCEQuery As System.Windows.Forms.TextBox
    Friend WithEvents SQLPWD As System.Windows.Forms.TextBox
    Friend WithEvents SQLIC As System.Windows.Forms.TextBox
    Friend WithEvents SQLUN As System.Windows.Forms.TextBox
    Friend WithEvents SQLDS As System.Windows.Forms.TextBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents SQLExec As System.Windows.Forms.Button
    Friend WithEvents ACCESSDS As System.Windows.Forms.TextBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents AccessExec As System.Windows.Forms.Button
    Friend WithEvents SQLCPWD As System.Windows.Forms.TextBox
    Friend WithEvents SQLCDS As System.Windows.Forms.TextBox
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents SQLCExec As System.Windows.Forms.Button
    Friend WithEvents SQLConfigura As System.Windows.Forms.Button
    Friend WithEvents AccessConfigura As System.Windows.Forms.Button
    Friend WithEvents SQLCEConfigura As System.Windows.Forms.Button
    Friend WithEvents LOG As System.Windows.Forms.ListBox

End Class
