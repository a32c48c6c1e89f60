Imports System.Drawing.Imaging
Imports System.IO
Imports System.Reflection
Imports System.Threading

''' <summary>
''' Drives Form1 with the stand-ins of stubs/ as a person would: picks list items, clicks buttons and
''' reads what the window shows. Form1's controls and fields are private, so they are reached by
''' reflection.
''' </summary>
Public Class Form1Tests

    ''' <summary>
    ''' Looks up a private instance field by its exact name on Form1's runtime type; if the field is
    ''' renamed, GetField returns Nothing and GetValue throws. The result is an Object, so callers
    ''' reach .Text, .SelectedIndex and PerformClick by late binding.
    ''' </summary>
    Private Shared Function Field(ByVal target As Object, ByVal name As String) As Object
        Return target.GetType().GetField(name, BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(target)
    End Function

    Private Shared Function Count(ByVal form As Form1) As String
        ' The count box stays empty until the first frame arrives, which is why Grab waits for
        ' non-empty text. The text is returned as a String, so numeric comparisons on it rely on
        ' implicit conversion.
        Return Field(form, "_textBox_C").Text
    End Function

    ''' <summary>Pumps the window's messages until done is true, or for the given seconds.</summary>
    Private Shared Sub Pump(ByVal seconds As Double, Optional ByVal done As Func(Of Boolean) = Nothing)
        ' The deadline is fixed before the loop, so the wait never runs past the given seconds,
        ' while done is rechecked about every 10 ms. DoEvents is what lets the form's timers and
        ' queued callbacks run on this test thread; without it the window would never update.
        Dim limit As DateTime = DateTime.Now.AddSeconds(seconds)
        Do Until DateTime.Now > limit OrElse (done IsNot Nothing AndAlso done())
            Application.DoEvents()
            Thread.Sleep(10)
        Loop
    End Sub

    ''' <summary>Shows Form1, picks the list items, clicks the button and waits for the first frame.</summary>
    Private Shared Function Grab(ByVal button As String, Optional ByVal color As Integer = 0,
                                 Optional ByVal channel As Integer = 0, Optional ByVal format As Integer = 0) As Form1
        Dim form As New Form1()
        form.Show()
        ' The lists are set after Show because showing the form selects item 0 in each list, as
        ' the Start test asserts, and that would overwrite an earlier choice.
        Field(form, "_comboBox_color").SelectedIndex = color
        Field(form, "_comboBox_channel").SelectedIndex = channel
        Field(form, "_comboBox_format").SelectedIndex = format
        Field(form, button).PerformClick()
        ' Waits up to five seconds for a first frame; the assert that follows turns a timeout into
        ' a test failure.
        Pump(5, Function() Count(form) <> "")
        Assert.NotEqual("", Count(form))
        Return form
    End Function

    Private Shared Function Picture(ByVal form As Form1) As Bitmap
        Return Field(form, "_pictureBox1").Image
    End Function

    <Fact>
    Public Sub ContinuousGrab_Y8_ShowsGreyFramesOfTheFormatAndTheCountRises()
        Dim form As Form1 = Grab("_button_continue")
        Try
            Dim image As Bitmap = Picture(form)
            Assert.Equal(New Size(640, 480), image.Size)
            Assert.Equal(PixelFormat.Format8bppIndexed, image.PixelFormat)
            ' Only palette entry 128 is checked: it must be the grey whose three channels are all
            ' 128.
            Assert.Equal(Color.FromArgb(128, 128, 128).ToArgb(), image.Palette.Entries(128).ToArgb())
            ' channel 0 starts with the white bar, black where the moving band crosses it
            Assert.Contains(image.GetPixel(4, 4).ToArgb(), {Color.White.ToArgb(), Color.Black.ToArgb()})
            Dim first As Integer = Count(form)
            Pump(0.5)
            Assert.True(Count(form) > first + 5, "count " & Count(form) & " after " & first)
            ' the first frame's bitmap is released once a later one shows
            Assert.Throws(Of ArgumentException)(Function() image.Width)
        Finally
            form.Close()
        End Try
    End Sub

    <Fact>
    Public Sub ContinuousGrab_RGB32_ShowsTheChosenChannelAtTheFormatSize()
        ' Colour item 4 must yield 32-bit RGB and format item 3 a 384 by 288 frame, as the asserts
        ' below check.
        Dim form As Form1 = Grab("_button_continue", color:=4, channel:=2, format:=3)
        Try
            Dim image As Bitmap = Picture(form)
            Assert.Equal(New Size(384, 288), image.Size)
            Assert.Equal(PixelFormat.Format32bppRgb, image.PixelFormat)
            ' channel 2 starts with the cyan bar, red where the moving band crosses it
            Assert.Contains(image.GetPixel(4, 4).ToArgb(), {Color.Cyan.ToArgb(), Color.Red.ToArgb()})
        Finally
            form.Close()
        End Try
    End Sub

    <Fact>
    Public Sub OneShotGrab_ShowsOneFrame()
        Dim form As Form1 = Grab("_button_one", format:=4)
        Try
            Assert.Equal(New Size(160, 120), Picture(form).Size)
            ' After half a second the count must still read "1", which shows that the one-shot
            ' button delivers exactly one frame.
            Pump(0.5)
            Assert.Equal("1", Count(form))
        Finally
            form.Close()
        End Try
    End Sub

    <Fact>
    Public Sub Stop_EndsTheFrames()
        Dim form As Form1 = Grab("_button_continue")
        Try
            Field(form, "_button_stop").PerformClick()
            ' The short pause lets frames already in flight land before the snapshot. The count
            ' must then stay fixed for the next half second.
            Pump(0.2)
            Dim stopped As String = Count(form)
            Pump(0.5)
            Assert.Equal(stopped, Count(form))
        Finally
            form.Close()
        End Try
    End Sub

    ''' <summary>Hands the first window other than Form1 to answer, once it shows.</summary>
    Private Shared Sub Answer(ByVal answer As Action(Of Form))
        ' A Forms timer only fires while messages are pumped, which includes the loop of a modal
        ' dialog or message box. That is how the answer runs while PerformClick or Show is
        ' blocked. The timer stops before calling answer, so only one window is answered.
        Dim timer As New System.Windows.Forms.Timer With {.Interval = 200}
        AddHandler timer.Tick,
            Sub()
                ' Any open window that is not a Form1 qualifies, so a window left open by another
                ' test would be answered instead.
                Dim window As Form = Application.OpenForms.Cast(Of Form)().FirstOrDefault(Function(f) TypeOf f IsNot Form1)
                If window Is Nothing Then Return
                timer.Stop()
                answer(window)
            End Sub
        timer.Start()
    End Sub

    ''' <summary>Fills in the save dialog's file name and type and presses the button.</summary>
    Private Shared Sub AnswerSaveDialog(ByVal fileName As String, ByVal type As Integer, ByVal button As String)
        Answer(Sub(dialog)
                   Dim controls = dialog.Controls.Cast(Of Control)()
                   ' Controls are found by their text: the field showing "Image" takes the file
                   ' name, the list whose text holds "(*." takes the type, and the button is
                   ' matched by its caption.
                   controls.First(Function(c) c.Text = "Image").Text = fileName
                   CType(controls.First(Function(c) c.Text.Contains("(*.")), ComboBox).SelectedIndex = type
                   CType(controls.First(Function(c) c.Text = button), Button).PerformClick()
               End Sub)
    End Sub

    <Fact>
    Public Sub Start_PicksTheFirstItemsAndTellsWhichPortDoesNotAnswer()
        Dim message As String = Nothing
        Answer(Sub(box)
                   message = Field(box, "msgbox_text")
                   box.Close()
               End Sub)
        ' The variable is set before Form1 is built, and the message expected on Show states 2
        ' ports. It is cleared in Finally so that other tests run without it.
        Environment.SetEnvironmentVariable("ANGELORTV_PORTS", "2")
        Dim form As New Form1()
        Try
            form.Show()
            ' The timer stores message while Show's message box is open, so it is already set by
            ' the time Show returns.
            Assert.Equal("Total No. of AngeloRTV Port = 2", message)
            For Each list As String In {"_comboBox_port", "_comboBox_channel", "_comboBox_format", "_comboBox_color"}
                Assert.Equal(0, Field(form, list).SelectedIndex)
            Next
            Assert.True(Field(form, "_radioButton_callback").Checked)
        Finally
            Environment.SetEnvironmentVariable("ANGELORTV_PORTS", Nothing)
            form.Close()
        End Try
    End Sub

    <Fact>
    Public Sub SaveImage_WritesTheLastFrameInTheChosenFormat()
        Dim form As Form1 = Grab("_button_one", format:=5)
        Dim folder As String = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())
        Directory.CreateDirectory(folder)
        Try
            ' Each pass arms an answer and then clicks save. The click blocks inside the dialog
            ' until the timer fills it in. Types 0, 1 and 2 must produce .tif, .bmp and .jpg.
            For type As Integer = 0 To 2
                AnswerSaveDialog(Path.Combine(folder, "shot" & type), type, "Save")
                Field(form, "_button_save").PerformClick()
            Next
            ' A cancelled dialog must write nothing, so the folder has to hold exactly the three
            ' names.
            AnswerSaveDialog(Path.Combine(folder, "cancelled"), 0, "Cancel")
            Field(form, "_button_save").PerformClick()
            Dim names() As String = {"shot0.tif", "shot1.bmp", "shot2.jpg"}
            Assert.Equal(names, Directory.GetFiles(folder).Select(Function(f) Path.GetFileName(f)).OrderBy(Function(f) f))
            Dim formats() As ImageFormat = {ImageFormat.Tiff, ImageFormat.Bmp, ImageFormat.Jpeg}
            For type As Integer = 0 To 2
                ' Using releases the file that Image.FromFile keeps open, so the Directory.Delete
                ' in Finally can remove the folder.
                Using image As Image = Image.FromFile(Path.Combine(folder, names(type)))
                    Assert.Equal(formats(type), image.RawFormat)
                    ' Format item 5 sets the frame to 192 by 144, and every saved file must keep
                    ' that size.
                    Assert.Equal(New Size(192, 144), image.Size)
                End Using
            Next
        Finally
            form.Close()
            Directory.Delete(folder, True)
        End Try
    End Sub

    <Fact>
    Public Sub Close_DuringContinuousGrab_EndsTheFrames()
        Dim form As Form1 = Grab("_button_continue")
        ' The form is closed while capture is still running. After a 0.2 second settle, Int_Count
        ' must not change, which proves that closing stops the frames.
        form.Close()
        Pump(0.2)
        Dim closed As UInteger = Field(form, "Int_Count")
        Pump(0.5)
        Assert.Equal(closed, Field(form, "Int_Count"))
    End Sub

End Class
