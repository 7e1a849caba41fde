''' <summary>
''' Shows an ADC driver's version and the latest channel 0 reading on a form, talking to the driver
''' through device I/O control calls on a handle opened once for the class. Form1_Load allocates a
''' 4-byte unmanaged buffer in bytePtr and reads the version into it. Each Timer1 tick frees and
''' reallocates that buffer, writes the channel number into it and reads the conversion result back
''' from it. Closing the form frees the buffer. Both calls pass a zero output size, so results are
''' taken from the input buffer rather than dataBuf.
''' </summary>
Public Class Form1

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

    Public Declare Function DeviceIoControl Lib "coredll.dll" Alias "DeviceIoControl" (ByVal hDevice As Integer, ByVal dwIoControlCode As Integer, ByVal lpInBuffer As IntPtr, ByVal nInBufferSize As Integer, ByVal lpOutBuffer() As Byte, ByVal nOutBufferSize As Integer, ByRef lpBytesReturned As Integer, ByVal lpOverlapped As IntPtr) As Integer
    Public Declare Function CreateFile Lib "coredll.dll" Alias "CreateFile" (ByVal lpFileName As String, ByVal dwDesiredAccess As UInt32, ByVal dwShareMode As UInt32, ByVal lpSecurityAttributes As IntPtr, ByVal dwCreationDisposition As UInt32, ByVal dwFlagsAndAttributes As UInt32, ByVal hTemplateFile As IntPtr) As IntPtr

    Const IOCTL_ADC_GET_VERSION As Integer = &H40000
    Const IOCTL_ADC_START_CONVERSION As Integer = &H40004
    Const IOCTL_ADC_GET_RESULT_OF_LAST_CONVERSION As Integer = &H40008
    Const IOCTL_ADC_START_CONVERSION_AND_GET_RESULT As Integer = &H4000C
    ''' <summary>
    ''' Unmanaged 4-byte buffer shared by Load, each tick and Closed; it carries the request in and
    ''' the driver's reply back.
    ''' </summary>
    Dim bytePtr As IntPtr
    ''' <summary>
    ''' Opened once when the class is first used: write access (&amp;H40000000), no sharing, and
    ''' only an existing device (creation disposition 3).
    ''' </summary>
    Shared _adcFile As IntPtr = CreateFile("ADC0:", &H40000000UL, 0, IntPtr.Zero, 3, 0, IntPtr.Zero)

    Private Sub Form1_Closed(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Closed
        Runtime.InteropServices.Marshal.FreeHGlobal(bytePtr)
    End Sub

    Private Sub Form1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim byteReturned As Integer = 1
        Dim dataBuf(4) As Byte
        Dim version = 0
        bytePtr = Runtime.InteropServices.Marshal.AllocHGlobal(4)

        DeviceIoControl(_adcFile, IOCTL_ADC_GET_VERSION, bytePtr, 4, dataBuf, 0, byteReturned, IntPtr.Zero)
        ' The version is read back from the input buffer, because the output buffer size passed is
        ' zero.
        version = Runtime.InteropServices.Marshal.PtrToStructure(bytePtr, GetType(Integer))
        Label1.Text = "Driver ADC version " + Str(version)

    End Sub

    Private Sub Timer1_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer1.Tick
        Dim byteReturned As Integer = 1
        Dim dataBuf(4) As Byte
        Dim channel As Integer
        Dim value As Integer
        Runtime.InteropServices.Marshal.FreeHGlobal(bytePtr)
        bytePtr = Runtime.InteropServices.Marshal.AllocHGlobal(4)

        channel = 0
        ' Channel 0 is written as the request; after the call the same 4 bytes hold the converted
        ' value.
        Runtime.InteropServices.Marshal.StructureToPtr(channel, bytePtr, False)

        DeviceIoControl(_adcFile, IOCTL_ADC_START_CONVERSION_AND_GET_RESULT, bytePtr, 4, dataBuf, 0, byteReturned, IntPtr.Zero)
        value = Runtime.InteropServices.Marshal.PtrToStructure(bytePtr, GetType(Integer))
        Label2.Text = "Channel 0 : " + Str(value)

    End Sub

End Class
