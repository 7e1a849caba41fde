' Drives a small pin test form by sending fixed-layout request structures to a device opened once
' through CreateFile, using DeviceIoControl. Form1_Load allocates one 16-byte unmanaged block,
' fills the port and pin tables, and sets up four LED pins as outputs and four button pins as
' inputs. Each LED button click flips a stored level in toggleLed, writes that level to the pin,
' then relabels the button from the stored level. Timer1_Tick reads four input pins through the
' same block and mirrors each level onto a check box. Form1_Closed frees the block, so no device
' call may come after it.
Imports System.Runtime.InteropServices

Public Class Form1

    Friend Enum GPIO_PIN_VALUE
        LOW
        HIGH
    End Enum
    Friend Enum GPIO_PIN_CONFIGURATION
        OUTPUT
        INPUT_WITH_PULLUP
        INPUT_WITHOUT_PULLUP
        INPUT_WITH_PULLDOWN
    End Enum

    Friend Enum GPIO_PORT
        PORT_A
        PORT_B
        PORT_C
        PORT_D
        PORT_E
        PORT_F
        PORT_G
        PORT_H
        PORT_I
        PORT_J
        PORT_K
        PORT_L
        PORT_M
        PORT_N
        PORT_O
        PORT_P
        PORT_Q
    End Enum

    ''' <summary>
    ''' Explicit offsets fix the unmanaged layout at four 4-byte fields, 16 bytes in all, which is
    ''' the size passed with the configuration request; moving a field changes the bytes sent.
    ''' </summary>
    <StructLayout(LayoutKind.Explicit)> Friend Structure GPIO_SET_PIN_CONFIGURATION
        <FieldOffset(0)> Public portNumber As GPIO_PORT
        <FieldOffset(4)> Public pinNumber As Integer
        <FieldOffset(8)> Public pinConfiguration As GPIO_PIN_CONFIGURATION
        <FieldOffset(12)> Public pinValue As GPIO_PIN_VALUE
    End Structure

    ''' <summary>
    ''' Shares the first three fields of the configuration request and is 12 bytes long, the size
    ''' passed when setting an output level.
    ''' </summary>
    <StructLayout(LayoutKind.Explicit)> Friend Structure GPIO_SET_PIN_OUTPUT_VALUE
        <FieldOffset(0)> Public portNumber As GPIO_PORT
        <FieldOffset(4)> Public pinNumber As Integer
        <FieldOffset(8)> Public pinValue As GPIO_PIN_VALUE
    End Structure

    ''' <summary>
    ''' Laid out like the set-value request; Timer1_Tick sends it with a pin number and then reads
    ''' pinValue back out of the same unmanaged block.
    ''' </summary>
    <StructLayout(LayoutKind.Explicit)> Friend Structure GPIO_GET_PIN_OUTPUT_VALUE
        <FieldOffset(0)> Public portNumber As GPIO_PORT
        <FieldOffset(4)> Public pinNumber As Integer
        <FieldOffset(8)> Public pinValue As GPIO_PIN_VALUE
    End Structure

    Const IOCTL_GPIO_SET_PIN_CONFIGURATION As Integer = &H40000
    Const IOCTL_GPIO_SET_PIN_OUTPUT_VALUE As Integer = &H40004
    Const IOCTL_GPIO_GET_PIN_INPUT_VALUE As Integer = &H40008

    ''' <summary>
    ''' One unmanaged block, allocated in Form1_Load and freed in Form1_Closed, shared by every
    ''' DeviceIoControl call; its 16 bytes fit the largest request structure.
    ''' </summary>
    Dim bytePtr As IntPtr
    ''' <summary>
    ''' Each array has five elements (indices 0 to 4), but only 0 to 3 are used, one per LED or
    ''' button. ledValues holds the level last sent to each LED, 0 or 1, and is the only record of
    ''' LED state.
    ''' </summary>
    Dim ledValues(4) As Byte
    Dim ledPinNumbers(4) As Byte
    Dim ledPorts(4) As GPIO_PORT
    Dim inputNumbers(4) As Integer
    Dim checkStates(4) As Integer

    <DllImport("coredll.dll")> _
   Public Shared Function DeviceIoControl(ByVal hDevice As Integer, _
              ByVal dwIoControlCode As Integer, _
              ByVal lpInBuffer As IntPtr, _
              ByVal nInBufferSize As Integer, _
              ByVal lpOutBuffer() As Byte, _
              ByVal nOutBufferSize As Integer, _
              ByRef lpBytesReturned As Integer, _
              ByVal lpOverlapped As IntPtr) As Integer

    End Function

    <DllImport("coredll.dll")> _
   Public Shared Function CreateFile(ByVal lpFileName As String, ByVal dwDesiredAccess As UInt32, ByVal dwShareMode As UInt32, ByVal lpSecurityAttributes As IntPtr, ByVal dwCreationDisposition As UInt32, ByVal dwFlagsAndAttributes As UInt32, ByVal hTemplateFile As IntPtr) As IntPtr
    End Function

    ''' <summary>
    ''' Opened once when the class is first used and shared by all instances; every DeviceIoControl
    ''' call goes through this handle.
    ''' </summary>
    Shared _gpioFile As IntPtr = CreateFile("GPI0:", &H40000000L, 0, IntPtr.Zero, 3, 0, IntPtr.Zero)

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Call toggleLed(0)

        ' toggleLed has already flipped ledValues(0), so the label shows the new state: starting
        ' from 0, a click sends HIGH and shows LED 1 ON.
        If (ledValues(0) = 1) Then
            Button1.Text = "LED 1 ON"
        Else
            Button1.Text = "LED 1 OFF"
        End If

    End Sub


    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        Call toggleLed(1)

        If (ledValues(1) = 1) Then
            Button2.Text = "LED 2 ON"
        Else
            Button2.Text = "LED 2 OFF"
        End If
    End Sub

    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        Call toggleLed(2)

        If (ledValues(2) = 1) Then
            Button3.Text = "LED 3 ON"
        Else
            Button3.Text = "LED 3 OFF"
        End If
    End Sub

    Private Sub Button4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button4.Click
        Call toggleLed(3)

        If (ledValues(3) = 1) Then
            Button4.Text = "LED 4 ON"
        Else
            Button4.Text = "LED 4 OFF"
        End If
    End Sub


    Private Sub Form1_Closed(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Closed
        ' Releases the unmanaged block allocated in Form1_Load; after this no handler may write
        ' through bytePtr.
        Marshal.FreeHGlobal(bytePtr)
    End Sub

    Private Sub Form1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim returned As Integer = 1
        Dim setPinConfigurationBuf As GPIO_SET_PIN_CONFIGURATION
        Dim outputBuf(4) As Byte
        ' 16 bytes holds the largest request, GPIO_SET_PIN_CONFIGURATION; toggleLed and
        ' Timer1_Tick both write into this block, so it must exist before they run.
        bytePtr = Marshal.AllocHGlobal(16)

        ledPorts(0) = GPIO_PORT.PORT_K
        ledPinNumbers(0) = 4
        ledPorts(1) = GPIO_PORT.PORT_K
        ledPinNumbers(1) = 5
        ledPorts(2) = GPIO_PORT.PORT_K
        ledPinNumbers(2) = 6
        ledPorts(3) = GPIO_PORT.PORT_K
        ledPinNumbers(3) = 7

        'config led buttons as output
        For i As Integer = 0 To 3
            setPinConfigurationBuf.pinConfiguration = GPIO_PIN_CONFIGURATION.OUTPUT
            setPinConfigurationBuf.pinValue = GPIO_PIN_VALUE.LOW ' not really necessary
            setPinConfigurationBuf.portNumber = ledPorts(i)
            ' Starting every LED at 0 keeps ledValues in line with the LOW level just configured,
            ' so the first click on each button sends HIGH.
            ledValues(i) = 0

            setPinConfigurationBuf.pinNumber = ledPinNumbers(i)
            ' The struct is copied into the shared block before each call because DeviceIoControl
            ' takes the request as a pointer; fDeleteOld is False because the struct holds no
            ' references to release.
            Marshal.StructureToPtr(setPinConfigurationBuf, bytePtr, False)
            ' outputBuf is passed with a size of 0, so nothing is returned into it.
            DeviceIoControl(_gpioFile, IOCTL_GPIO_SET_PIN_CONFIGURATION, bytePtr, 16, outputBuf, 0, returned, IntPtr.Zero)
        Next

        'init led button text
        Button1.Text = "LED 1 OFF"
        Button2.Text = "LED 2 OFF"
        Button3.Text = "LED 3 OFF"
        Button4.Text = "LED 4 OFF"

        'configure inputs
        inputNumbers(0) = 0
        inputNumbers(1) = 1
        inputNumbers(2) = 2
        inputNumbers(3) = 3

        'config buttons inputs pins
        setPinConfigurationBuf.portNumber = GPIO_PORT.PORT_N
        setPinConfigurationBuf.pinConfiguration = GPIO_PIN_CONFIGURATION.INPUT_WITHOUT_PULLUP
        For i As Integer = 0 To 3
            setPinConfigurationBuf.pinNumber = inputNumbers(i)
            Marshal.StructureToPtr(setPinConfigurationBuf, bytePtr, False)
            DeviceIoControl(_gpioFile, IOCTL_GPIO_SET_PIN_CONFIGURATION, bytePtr, 16, outputBuf, 0, returned, IntPtr.Zero)
        Next

        'init labels
        CheckBox1.Text = "Button 1"
        CheckBox2.Text = "Button 2"
        CheckBox3.Text = "Button 3"
        CheckBox4.Text = "Button 4"

    End Sub

    Private Sub toggleLed(ByVal ledNumber As Byte)

        Dim returned As Integer = 1
        Dim setPortValueBuf As GPIO_SET_PIN_OUTPUT_VALUE
        Dim outputBuf(4) As Byte

        ' Flips the stored level first and then sends the new one, so ledValues and the pin change
        ' together. For example, ledValues(2)=1 becomes 0, and LOW is written to port K pin 6.
        If (ledValues(ledNumber) = 1) Then
            ledValues(ledNumber) = 0
            setPortValueBuf.pinValue = GPIO_PIN_VALUE.LOW
        Else
            ledValues(ledNumber) = 1
            setPortValueBuf.pinValue = GPIO_PIN_VALUE.HIGH
        End If

        setPortValueBuf.portNumber = ledPorts(ledNumber)
        setPortValueBuf.pinNumber = ledPinNumbers(ledNumber)
        Marshal.StructureToPtr(setPortValueBuf, bytePtr, False)
        ' 12 is the size of GPIO_SET_PIN_OUTPUT_VALUE; the last four bytes left in the 16-byte
        ' block from earlier requests are not sent.
        DeviceIoControl(_gpioFile, IOCTL_GPIO_SET_PIN_OUTPUT_VALUE, bytePtr, 12, outputBuf, 0, returned, IntPtr.Zero)

    End Sub

    Private Sub Timer1_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer1.Tick

        Dim returned As Integer = 1
        Dim getPinValueBuf As GPIO_GET_PIN_OUTPUT_VALUE

        Dim outputBuf(4) As Byte

        ' The port is set once outside the loop; each pass changes only pinNumber. Port N and the
        ' pins from the inputNumbers table are the ones Form1_Load configured as inputs.
        getPinValueBuf.portNumber = GPIO_PORT.PORT_N
        For i As Integer = 0 To 3
            Dim pinValueBuf As GPIO_GET_PIN_OUTPUT_VALUE

            getPinValueBuf.pinNumber = inputNumbers(i)
            Marshal.StructureToPtr(getPinValueBuf, bytePtr, False)

            DeviceIoControl(_gpioFile, IOCTL_GPIO_GET_PIN_INPUT_VALUE, bytePtr, 12, outputBuf, 0, returned, IntPtr.Zero)
            ' The pin level is read back from the unmanaged block that carried the request, not
            ' from outputBuf, which was given a size of 0.
            pinValueBuf = CType(Marshal.PtrToStructure(bytePtr, _
               GetType(GPIO_GET_PIN_OUTPUT_VALUE)), GPIO_GET_PIN_OUTPUT_VALUE)

            ' Any value other than HIGH counts as 0, so the matching check box is cleared.
            If (pinValueBuf.pinValue = GPIO_PIN_VALUE.HIGH) Then
                checkStates(i) = 1
            Else
                checkStates(i) = 0
            End If
        Next

        ' checkStates is filled for all four pins before any check box is updated, so the four
        ' boxes change together within one tick.
        If (checkStates(0) = 1) Then
            CheckBox1.CheckState = CheckState.Checked
        Else
            CheckBox1.CheckState = CheckState.Unchecked
        End If

        If (checkStates(1) = 1) Then
            CheckBox2.CheckState = CheckState.Checked
        Else
            CheckBox2.CheckState = CheckState.Unchecked
        End If

        If (checkStates(2) = 1) Then
            CheckBox3.CheckState = CheckState.Checked
        Else
            CheckBox3.CheckState = CheckState.Unchecked
        End If

        If (checkStates(3) = 1) Then
            CheckBox4.CheckState = CheckState.Checked
        Else
            CheckBox4.CheckState = CheckState.Unchecked
        End If
    End Sub
End Class
