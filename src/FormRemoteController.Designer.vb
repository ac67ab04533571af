<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormRemoteController
    Inherits System.Windows.Forms.Form

    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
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

    'Windows フォーム デザイナーで必要です。
    Private components As System.ComponentModel.IContainer

    'メモ: 以下のプロシージャは Windows フォーム デザイナーで必要です。
    'Windows フォーム デザイナーを使用して変更できます。  
    'コード エディターを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.ButtonMeasurement = New System.Windows.Forms.Button()
        Me.ButtonSave = New System.Windows.Forms.Button()
        Me.TextBoxSavePath = New System.Windows.Forms.TextBox()
        Me.TextBoxDestination = New System.Windows.Forms.TextBox()
        Me.LabelTo = New System.Windows.Forms.Label()
        Me.TextBoxCommand = New System.Windows.Forms.TextBox()
        Me.LabelArrow = New System.Windows.Forms.Label()
        Me.TextBoxStatus = New System.Windows.Forms.TextBox()
        Me.ButtonAbort = New System.Windows.Forms.Button()
        Me.MeasurementWorker = New System.ComponentModel.BackgroundWorker()
        Me.SuspendLayout()
        '
        'ButtonMeasurement
        '
        Me.ButtonMeasurement.Enabled = False
        Me.ButtonMeasurement.Font = New System.Drawing.Font("MS UI Gothic", 18.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.ButtonMeasurement.Location = New System.Drawing.Point(11, 53)
        Me.ButtonMeasurement.Name = "ButtonMeasurement"
        Me.ButtonMeasurement.Size = New System.Drawing.Size(256, 55)
        Me.ButtonMeasurement.TabIndex = 1
        Me.ButtonMeasurement.Text = "Measurement"
        Me.ButtonMeasurement.UseVisualStyleBackColor = True
        '
        'ButtonSave
        '
        Me.ButtonSave.Enabled = False
        Me.ButtonSave.Font = New System.Drawing.Font("MS UI Gothic", 18.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.ButtonSave.Location = New System.Drawing.Point(12, 220)
        Me.ButtonSave.Name = "ButtonSave"
        Me.ButtonSave.Size = New System.Drawing.Size(256, 55)
        Me.ButtonSave.TabIndex = 2
        Me.ButtonSave.Text = "Save"
        Me.ButtonSave.UseVisualStyleBackColor = True
        '
        'TextBoxSavePath
        '
        Me.TextBoxSavePath.Location = New System.Drawing.Point(12, 199)
        Me.TextBoxSavePath.Name = "TextBoxSavePath"
        Me.TextBoxSavePath.Size = New System.Drawing.Size(255, 19)
        Me.TextBoxSavePath.TabIndex = 3
        Me.TextBoxSavePath.Text = "C:/users/User01/Desktop/data.ret"
        '
        'TextBoxDestination
        '
        Me.TextBoxDestination.BackColor = System.Drawing.SystemColors.ButtonShadow
        Me.TextBoxDestination.Location = New System.Drawing.Point(34, 14)
        Me.TextBoxDestination.Name = "TextBoxDestination"
        Me.TextBoxDestination.Size = New System.Drawing.Size(233, 19)
        Me.TextBoxDestination.TabIndex = 4
        Me.TextBoxDestination.Text = "ME"
        '
        'LabelTo
        '
        Me.LabelTo.AutoSize = True
        Me.LabelTo.Location = New System.Drawing.Point(10, 17)
        Me.LabelTo.Name = "LabelTo"
        Me.LabelTo.Size = New System.Drawing.Size(18, 12)
        Me.LabelTo.TabIndex = 5
        Me.LabelTo.Text = "To"
        '
        'TextBoxCommand
        '
        Me.TextBoxCommand.BackColor = System.Drawing.SystemColors.ButtonShadow
        Me.TextBoxCommand.Location = New System.Drawing.Point(12, 326)
        Me.TextBoxCommand.Name = "TextBoxCommand"
        Me.TextBoxCommand.Size = New System.Drawing.Size(255, 19)
        Me.TextBoxCommand.TabIndex = 6
        '
        'LabelArrow
        '
        Me.LabelArrow.AutoSize = True
        Me.LabelArrow.Location = New System.Drawing.Point(129, 348)
        Me.LabelArrow.Name = "LabelArrow"
        Me.LabelArrow.Size = New System.Drawing.Size(17, 12)
        Me.LabelArrow.TabIndex = 7
        Me.LabelArrow.Text = "↓"
        '
        'TextBoxStatus
        '
        Me.TextBoxStatus.BackColor = System.Drawing.SystemColors.ButtonShadow
        Me.TextBoxStatus.Font = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.TextBoxStatus.Location = New System.Drawing.Point(12, 363)
        Me.TextBoxStatus.Name = "TextBoxStatus"
        Me.TextBoxStatus.Size = New System.Drawing.Size(256, 23)
        Me.TextBoxStatus.TabIndex = 8
        '
        'ButtonAbort
        '
        Me.ButtonAbort.Enabled = False
        Me.ButtonAbort.Font = New System.Drawing.Font("MS UI Gothic", 18.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.ButtonAbort.Location = New System.Drawing.Point(11, 114)
        Me.ButtonAbort.Name = "ButtonAbort"
        Me.ButtonAbort.Size = New System.Drawing.Size(256, 55)
        Me.ButtonAbort.TabIndex = 9
        Me.ButtonAbort.Text = "Abort"
        Me.ButtonAbort.UseVisualStyleBackColor = True
        '
        'FormRemoteController
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(281, 411)
        Me.Controls.Add(Me.ButtonAbort)
        Me.Controls.Add(Me.TextBoxStatus)
        Me.Controls.Add(Me.LabelArrow)
        Me.Controls.Add(Me.TextBoxCommand)
        Me.Controls.Add(Me.LabelTo)
        Me.Controls.Add(Me.TextBoxDestination)
        Me.Controls.Add(Me.TextBoxSavePath)
        Me.Controls.Add(Me.ButtonSave)
        Me.Controls.Add(Me.ButtonMeasurement)
        Me.Name = "FormRemoteController"
        Me.Text = "RemoteController"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents ButtonMeasurement As Button
    Friend WithEvents ButtonSave As Button
    Friend WithEvents TextBoxSavePath As TextBox
    Friend WithEvents TextBoxDestination As TextBox
    Friend WithEvents LabelTo As Label
    Friend WithEvents TextBoxCommand As TextBox
    Friend WithEvents LabelArrow As Label
    Friend WithEvents TextBoxStatus As TextBox
    Friend WithEvents ButtonAbort As Button
    Friend WithEvents MeasurementWorker As System.ComponentModel.BackgroundWorker
End Class
