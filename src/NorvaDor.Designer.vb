<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class NorvaDor
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()>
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
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(NorvaDor))
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.Header = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        '
        'Timer1
        '
        Me.Timer1.Interval = 10000
        '
        'Header
        '
        Me.Header.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.Header.AutoSize = True
        Me.Header.Location = New System.Drawing.Point(13, 9)
        Me.Header.Margin = New System.Windows.Forms.Padding(0)
        Me.Header.Name = "Header"
        Me.Header.Size = New System.Drawing.Size(159, 50)
        Me.Header.TabIndex = 0
        Me.Header.Text = "Updating App" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Please Wait..."
        Me.Header.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'NorvaDor
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(13.0!, 25.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackgroundImage = My.Resources.Resources.LogoX50
        Me.ClientSize = New System.Drawing.Size(184, 161)
        Me.Controls.Add(Me.Header)
        Me.DoubleBuffered = True
        Me.Font = New System.Drawing.Font("Verdana", 15.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Margin = New System.Windows.Forms.Padding(7, 6, 7, 6)
        Me.MaximumSize = New System.Drawing.Size(200, 200)
        Me.MinimumSize = New System.Drawing.Size(200, 200)
        Me.Name = "NorvaDor"
        Me.Text = "T.S.A.S. Legacy App Updater"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Timer1 As Timer
    Friend WithEvents Header As Label
End Class
