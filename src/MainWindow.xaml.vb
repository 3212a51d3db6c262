Imports System.Timers
Imports System.Windows
Imports System.Windows.Threading
Imports ADwin.Driver

Public Class MainWindow

    Private INDEX_PAR_MIN As Integer = 1 ' Parameter No. for min. value recorded
    Private INDEX_PAR_MAX As Integer = 2 ' Parameter No. for max. value recorded
    Private INDEX_PAR_10 As Integer = 10 ' Parameter for process to update input fields

    Private MyADwinSystem As ADwinSystem
    Private dt As DispatcherTimer
    Private process As String = "C:\ADwin\ADbasic\samples_ADwin\BAS_DMO1.t91"

    Private Sub Window_Loaded_1(sender As Object, e As RoutedEventArgs)
        MyADwinSystem = New ADwinSystem(1)
        MyADwinSystem.DeviceNumber = 1
        Try
            ' Boot runs before Load. If either one throws, Start stays disabled, so the routine
            ' can never be started without a loaded process.
            MyADwinSystem.Boot(CType(4, ProcessorType))
            MyADwinSystem.Processes(1).Load(process)
            Linfo.Content = "Boot and load process successfully"
            BStart.IsEnabled = True
        Catch ex As ADwinSystemException
            Linfo.Content = " Boot and/or Load ADwin System failed!"
        End Try

        ' The timer will update the  user interface
        '
        dt = New DispatcherTimer()
        AddHandler dt.Tick, AddressOf dispatcherTimer_Tick
        ' The timer is only set up here. It first runs when Start is pressed, and then ticks once
        ' a second.
        dt.Interval = New TimeSpan(0, 0, 1)

    End Sub

    Private Sub BStart_Click_1(sender As Object, e As RoutedEventArgs) Handles BStart.Click
        BStop.IsEnabled = True
        BStart.IsEnabled = False
        Try
            ' start process 1
            '
            MyADwinSystem.Processes(1).Start()

            ' start timer
            '
            dt.Start()

            Linfo.Content = "Process started successfully"
        Catch ex As ADwinSystemException
            dt.Stop()
            MessageBox.Show(ex.Message)
        End Try
    End Sub

    Private Sub BStop_Click(sender As Object, e As RoutedEventArgs) Handles BStop.Click
        BStop.IsEnabled = False
        BStart.IsEnabled = True

        Try
            ' stop process 1
            '
            MyADwinSystem.Processes(1).Stop()
            Linfo.Content = "Process stopped successfully"
        Catch ex As ADwinSystemException
            dt.Stop()
            MessageBox.Show(ex.Message)
        End Try

        ' stop timer
        '
        dt.Stop()
    End Sub

    Public Sub dispatcherTimer_Tick(sender As Object, e As EventArgs)
        ' If the read throws, this zero-filled array is kept, so parameter 10 reads 0 and the
        ' fields keep their old values.
        Dim pars_array(80) As Integer
        Dim min_value As Integer
        Dim max_value As Integer
        Try
            ' read out parameter array
            '
            pars_array = MyADwinSystem.Pars.GetAsArray(FirstArrayIndex.One)
        Catch ex As ADwinSystemException
            ' The timer stops before the message box so that a lasting failure does not raise a
            ' new box every second.
            dt.Stop()
            MessageBox.Show(ex.Message)
        End Try
        ' The fields update only while parameter 10 equals 1.
        If pars_array(INDEX_PAR_10) = 1 Then

            ' Read Minimum und Maximum from parameter array
            '
            min_value = pars_array(INDEX_PAR_MIN)
            max_value = pars_array(INDEX_PAR_MAX)

            ' write the parameters in the textBox to update the user interface
            '
            TBmin.Text = min_value.ToString()
            TBmax.Text = max_value.ToString()
        End If
    End Sub

    Private Sub BQuit_Click(sender As Object, e As RoutedEventArgs) Handles BQuit.Click
        ' Exit the process.
        '
        If BStop.IsEnabled = True Then
            ' Stop is enabled only after Start was pressed, so the routine and the timer are
            ' stopped before the window closes.
            BStop_Click(sender, e)
        End If

        Me.Close()
    End Sub

End Class
