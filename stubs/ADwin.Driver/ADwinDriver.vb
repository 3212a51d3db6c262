' Stand-in for the ADwin real-time device and its driver library (ADwin.Driver), which cannot be
' had here. It holds only the members that the window calls. The device keeps the global Integer
' parameters Par_1 to Par_80; a loaded routine, while its process runs, samples a 16-bit input at
' each read of the parameters, keeps the smallest value since Start in Par_1 and the largest in
' Par_2, and sets Par_10 = 1 so that the PC updates its fields. The routine's file is not read.
Namespace ADwin.Driver

    Public Enum ProcessorType
        ' The window passes its processor type as a number; the stand-in boots any type.
        Unspecified = 0
    End Enum

    Public Enum FirstArrayIndex
        One = 1
    End Enum

    Public Class ADwinSystemException
        Inherits Exception

        Public Sub New(message As String)
            MyBase.New(message)
        End Sub
    End Class

    Public Class ADwinSystem
        Friend ReadOnly Values(80) As Integer
        Private ReadOnly processList As New Dictionary(Of Integer, Process)
        Private ReadOnly adc As New Random()

        Public Property DeviceNumber As Integer
        Public ReadOnly Property Pars As GlobalParameters

        Public Sub New(deviceNumber As Integer)
            Me.DeviceNumber = deviceNumber
            Pars = New GlobalParameters(Me)
        End Sub

        ' Booting resets the device: all parameters are 0 and no process is loaded.
        Public Sub Boot(processorType As ProcessorType)
            Array.Clear(Values, 0, Values.Length)
            processList.Clear()
        End Sub

        Public ReadOnly Property Processes(number As Integer) As Process
            Get
                If Not processList.ContainsKey(number) Then processList(number) = New Process(Me)
                Return processList(number)
            End Get
        End Property

        Friend Sub RunProcesses()
            For Each runningProcess In processList.Values
                runningProcess.Run()
            Next
        End Sub

        Friend Function SampleInput() As Integer
            Return adc.Next(65536)
        End Function
    End Class

    Public Class GlobalParameters
        Private ReadOnly device As ADwinSystem

        Friend Sub New(device As ADwinSystem)
            Me.device = device
        End Sub

        ' Returns a copy of the parameters with Par_n at index n.
        Public Function GetAsArray(firstIndex As FirstArrayIndex) As Integer()
            device.RunProcesses()
            Return CType(device.Values.Clone(), Integer())
        End Function
    End Class

    Public Class Process
        Private ReadOnly device As ADwinSystem
        Private fileName As String
        Private running As Boolean

        Friend Sub New(device As ADwinSystem)
            Me.device = device
        End Sub

        Public Sub Load(fileName As String)
            Me.fileName = fileName
        End Sub

        Public Sub Start()
            If fileName Is Nothing Then Throw New ADwinSystemException("Process not loaded: it cannot be started.")
            device.Values(1) = 65535
            device.Values(2) = 0
            running = True
            Run()
        End Sub

        Public Sub [Stop]()
            running = False
        End Sub

        ' One pass of the routine: sample the input and record the minimum and maximum.
        Friend Sub Run()
            If Not running Then Return
            Dim value = device.SampleInput()
            device.Values(1) = Math.Min(device.Values(1), value)
            device.Values(2) = Math.Max(device.Values(2), value)
            device.Values(10) = 1
        End Sub
    End Class

End Namespace
