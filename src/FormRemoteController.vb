''' <summary>
''' Drives a remote measurement session. On load it starts the message transceiver and, only if that
''' returns 0, opens a named shared-memory channel; the result sets the status colour and enables or
''' disables Measurement and Abort. Measurement sends doMeasurement from a background worker, so the
''' blocking call leaves the form responsive, and keeps the reply in a field that the completion
''' handler reads. Save is enabled only after a reply of exactly "OK", and sends saveData with the
''' path on the UI thread. Abort writes "[CANCEL]" into the shared memory instead of sending a
''' message.
''' </summary>
Public Class FormRemoteController
    Private measurementAnswer As String = ""

    Private Sub FormRemoteController_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Dim Result As Integer
        Result = MessageTransceiver_Start("VBRemoteController")
        If Result = 0 Then
            SharedMemory.StartSharing("Local\PrideTix_PluginWinMsgRemoteScriptingME_Abort", 1024, Result)
        End If
        If Result = 0 Then
                TextBoxStatus.BackColor = Color.Green
                TextBoxStatus.Text = "INIT OK"
                ButtonMeasurement.Enabled = True
                ButtonAbort.Enabled = True
            Else
                TextBoxStatus.BackColor = Color.Red
                TextBoxStatus.Text = "INIT NG"
                ButtonMeasurement.Enabled = False
                ButtonAbort.Enabled = False
            End If
    End Sub

    Private Sub ButtonMeasurement_Click(sender As Object, e As EventArgs) Handles ButtonMeasurement.Click
        TextBoxStatus.BackColor = Color.LightGray
        ButtonMeasurement.Enabled = False
        ButtonSave.Enabled = False

        MeasurementWorker.RunWorkerAsync(TextBoxDestination.Text)
    End Sub

    Private Sub ButtonSave_Click(sender As Object, e As EventArgs) Handles ButtonSave.Click
        Dim destination As String
        Dim savePath As String
        Dim command As String
        Dim result As String

        destination = TextBoxDestination.Text

        savePath = TextBoxSavePath.Text

        command = "WinMsgScript::saveData(""" + savePath + """)"
        TextBoxCommand.Text = command

        TextBoxStatus.BackColor = Color.LightGray

        result = MessageTransceiver_SendMessageBlocking(destination, command)
        TextBoxStatus.Text = result
        If result Is Nothing OrElse Not (result.Equals("OK")) Then
            TextBoxStatus.BackColor = Color.Red
        Else
            TextBoxStatus.BackColor = Color.Green
        End If
    End Sub

    Private Sub ButtonAbort_Click(sender As Object, e As EventArgs) Handles ButtonAbort.Click
        Dim message As Byte()
        message = System.Text.Encoding.Default.GetBytes("[CANCEL]")
        SharedMemory.Share("Local\PrideTix_PluginWinMsgRemoteScriptingME_Abort", message, message.Length)
    End Sub

    Private Sub MeasurementWorker_DoWork(sender As Object, e As System.ComponentModel.DoWorkEventArgs) Handles MeasurementWorker.DoWork
        Dim destination As String
        Dim command As String

        destination = e.Argument
        command = "WinMsgScript::doMeasurement()"
        measurementAnswer = MessageTransceiver_SendMessageBlocking(destination, command)
    End Sub

    Private Sub MeasurementWorker_RunWorkerCompleted(sender As Object, e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles MeasurementWorker.RunWorkerCompleted
        ButtonMeasurement.Enabled = True

        TextBoxStatus.Text = measurementAnswer
        If measurementAnswer Is Nothing OrElse Not (measurementAnswer.Equals("OK")) Then
            TextBoxStatus.BackColor = Color.Red
        Else
            TextBoxStatus.BackColor = Color.Green
            ButtonSave.Enabled = True
        End If
    End Sub
End Class
