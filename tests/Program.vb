' Job tests for both programs: each creates the real Form1, shows it and works it through its
' controls, with the device stand-in from stubs/ loaded (LD_LIBRARY_PATH=stubs). Button levels
' and ADC values go in through the inputs file; LED levels are read back from the stand-in.

Module Program
    Const GET_PIN_INPUT_VALUE As Integer = &H40008
    Const PORT_K As Integer = 10
    ReadOnly inputsFile As String = IO.Path.GetTempFileName()

    Sub Main()
        Environment.SetEnvironmentVariable("DEVICE_INPUTS", inputsFile)
        Dim tests As New List(Of Action) From {
            AddressOf GpioStart, AddressOf GpioLeds, AddressOf GpioButtons, AddressOf AdcStart, AddressOf AdcReading}
        Dim passed = 0, failed = 0
        For Each test In tests
            Try
                test()
                passed += 1
                Console.WriteLine("PASS " & test.Method.Name)
            Catch ex As Exception
                failed += 1
                Console.WriteLine("FAIL " & test.Method.Name & ": " & ex.Message)
            End Try
        Next
        Console.WriteLine(passed & " passed, " & failed & " failed")
        Environment.Exit(If(failed = 0, 0, 1))
    End Sub

    Sub Check(ok As Boolean, what As String)
        If Not ok Then Throw New Exception(what)
    End Sub

    ' Pumps the form's messages until the condition holds, for at most three seconds of ticks.
    Function WaitFor(condition As Func(Of Boolean)) As Boolean
        Dim deadline = DateTime.Now.AddSeconds(3)
        While Not condition() AndAlso DateTime.Now < deadline
            Application.DoEvents()
            Threading.Thread.Sleep(20)
        End While
        Return condition()
    End Function

    Function KLevel(pin As Integer) As Integer
        Dim device = TestGPIO_VB.Form1.CreateFile("GPI0:", &H40000000L, 0, IntPtr.Zero, 3, 0, IntPtr.Zero)
        Dim block = Marshal.AllocHGlobal(12)
        Marshal.WriteInt32(block, 0, PORT_K)
        Marshal.WriteInt32(block, 4, pin)
        TestGPIO_VB.Form1.DeviceIoControl(device, GET_PIN_INPUT_VALUE, block, 12, New Byte(4) {}, 0, 0, IntPtr.Zero)
        KLevel = Marshal.ReadInt32(block, 8)
        Marshal.FreeHGlobal(block)
    End Function

    Function Shown(form As Form) As Form
        form.Show()
        Application.DoEvents()
        Return form
    End Function

    ' Timer1 is not among the form's components, so closing leaves it ticking on the block that
    ' Form1_Closed freed; in the programs the process ends with the form, here the next test runs.
    Sub CloseForm(form As Form)
        Dim timer = form.GetType().GetProperty("Timer1", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
        CType(timer.GetValue(form), Timer).Stop()
        form.Close()
    End Sub

    Sub GpioStart()
        IO.File.WriteAllText(inputsFile, "")
        Dim form = Shown(New TestGPIO_VB.Form1())
        For i = 1 To 4
            Check(form.Controls("Button" & i).Text = "LED " & i & " OFF", "Button" & i & " text")
            Check(form.Controls("CheckBox" & i).Text = "Button " & i, "CheckBox" & i & " text")
            Check(KLevel(3 + i) = 0, "port K pin " & (3 + i) & " not LOW")
        Next
        CloseForm(form)
    End Sub

    Sub GpioLeds()
        Dim form = Shown(New TestGPIO_VB.Form1())
        Dim button2 = CType(form.Controls("Button2"), Button)
        button2.PerformClick()
        Check(KLevel(5) = 1 AndAlso button2.Text = "LED 2 ON", "first click")
        button2.PerformClick()
        Check(KLevel(5) = 0 AndAlso button2.Text = "LED 2 OFF", "second click")
        Check(KLevel(4) = 0 AndAlso KLevel(6) = 0 AndAlso KLevel(7) = 0, "other LEDs changed")
        CloseForm(form)
    End Sub

    Sub GpioButtons()
        Dim form = Shown(New TestGPIO_VB.Form1())
        Dim box = Function(i As Integer) CType(form.Controls("CheckBox" & i), CheckBox).Checked
        IO.File.WriteAllText(inputsFile, "GPIO N 0 1" & vbLf & "GPIO N 2 1" & vbLf)
        Check(WaitFor(Function() box(1) AndAlso box(3)), "pins 0 and 2 not shown")
        Check(Not box(2) AndAlso Not box(4), "pins 1 and 3 shown")
        IO.File.WriteAllText(inputsFile, "")
        Check(WaitFor(Function() Not (box(1) Or box(2) Or box(3) Or box(4))), "released buttons still shown")
        CloseForm(form)
    End Sub

    Sub AdcStart()
        IO.File.WriteAllText(inputsFile, "ADC version 3" & vbLf)
        Dim form = Shown(New TestADC_VB.Form1())
        Check(form.Controls("Label1").Text = "Driver ADC version  3", "Label1: " & form.Controls("Label1").Text)
        CloseForm(form)
    End Sub

    Sub AdcReading()
        IO.File.WriteAllText(inputsFile, "ADC 0 512" & vbLf)
        Dim form = Shown(New TestADC_VB.Form1())
        Dim label2 = form.Controls("Label2")
        Check(WaitFor(Function() label2.Text = "Channel 0 :  512"), "Label2: " & label2.Text)
        IO.File.WriteAllText(inputsFile, "ADC 0 700" & vbLf)
        Check(WaitFor(Function() label2.Text = "Channel 0 :  700"), "changed value: " & label2.Text)
        CloseForm(form)
    End Sub
End Module
