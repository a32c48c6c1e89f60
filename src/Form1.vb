' Runs a video-capture window on top of the AngeloRTV_ library functions. The buttons reconfigure
' a port and then start, stop or save capture, and the library calls CallBackProc for each frame.
' CallBackProc wraps the frame buffer in a Bitmap, stores it in the shared bmp field and sends a
' synchronous WM_Bmp message to the form's own handle, which DefWndProc handles by showing that
' bitmap. captureimage runs before each capture start because it sets the pixel format and bytes
' per pixel that CallBackProc relies on. Form1_Load must run first, since it creates the callback
' delegate and records the window handle.
Imports System.Drawing.Imaging

Public Class Form1

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

    ''' <summary>
    ''' Ports 0 to 3 are the ones initialised on load and stopped or closed in bulk.
    ''' </summary>
    Const Max_Port As Integer = 4

    Private bmp As Bitmap
    ''' <summary>
    ''' Kept in a field so the delegate passed to AngeloRTV_Set_Callback stays referenced and is not
    ''' garbage-collected while the library can still call it.
    ''' </summary>
    Private mycallback As CallBack

    ''' <summary>
    ''' Read once in Form1_Load, so CallBackProc can address the form without touching the Handle
    ''' property.
    ''' </summary>
    Private m_handle As IntPtr
    Private PortNo As Short = 0
    Private Channel As Short
    Private Status As Integer
    Private m_width, m_height As Integer
    Private Video_Format As Byte
    Private Color_Format As Byte
    Private Byte_Pixel As Byte
    Private m_color As PixelFormat
    Private Int_Count As UInt32 = 0

    Const WM_Bmp As Integer = &H400 'User Message WM_User

    <System.Runtime.InteropServices.DllImport("user32.dll", EntryPoint:="SendMessage", CharSet:=System.Runtime.InteropServices.CharSet.Auto, SetLastError:=True)> _
    Public Shared Function SendMessage(ByVal hWnd As IntPtr, ByVal Msg As UInt32, ByVal wParam As IntPtr, ByVal lParam As IntPtr) As IntPtr
    End Function

    ''' <summary>
    ''' The form's normal message handling does not handle WM_Bmp, so it reaches this override;
    ''' every other message goes to the base handler.
    ''' </summary>
    Protected Overrides Sub DefWndProc(ByRef m As System.Windows.Forms.Message)
        Select Case m.Msg
            Case WM_Bmp
                textBox_C.Text = Int_Count.ToString '讀圖顯示
                Dim shown As Image = pictureBox1.Image
                pictureBox1.Image = bmp
                If shown IsNot Nothing AndAlso shown IsNot bmp Then shown.Dispose() ' release the previous frame's bitmap
                pictureBox1.Width = bmp.Width
                pictureBox1.Height = bmp.Height
            Case Else
                MyBase.DefWndProc(m)
        End Select
    End Sub

    ''' <summary>
    ''' The PortNo parameter shadows the field of the same name, so each library call here uses the
    ''' port that the library passes in.
    ''' </summary>
    Public Sub CallBackProc(ByVal BufferAddress As IntPtr, ByVal PortNo As Short)
        Dim j As Integer
        Dim pImage As IntPtr = IntPtr.Zero
        Dim nStatus As Integer = 0


        ' The bitmap built below points at BufferAddress without copying the pixels, with a row
        ' stride of m_width times Byte_Pixel; for example, 640 wide at 24 bits gives 1920 bytes
        ' per row.
        Int_Count += 1
        '呼叫Angeo庫函式，當圖片有變動時，非同步傳回Buffer指標及影像長寬
        AngeloRTV_Get_Frame(PortNo, pImage, m_width, m_height, nStatus)
        '將影片變成點陣圖
        bmp = New Bitmap(m_width, m_height, m_width * Byte_Pixel, m_color, BufferAddress)
        '若為灰階則配色
        If m_color = PixelFormat.Format8bppIndexed Then
            ' An 8-bit indexed bitmap has 256 palette entries, and entry j becomes gray level j,
            ' so pixel value 128 shows as mid-gray.
            Dim pal As ColorPalette = bmp.Palette
            For j = 0 To pal.Entries.Length - 1
                pal.Entries(j) = Color.FromArgb(255, j, j, j)
            Next
            ' Palette returns a copy, so the edited entries take effect only when the palette is
            ' assigned back.
            bmp.Palette = pal
        End If
        ' SendMessage blocks until DefWndProc has shown the bitmap, so the frame is on screen
        ' before this callback returns.
        SendMessage(m_handle, WM_Bmp, 0, 0) '傳送圖片顯示給主視窗

    End Sub

    Private Sub captureimage()

        Dim i As Integer
        PortNo = Int16.Parse(comboBox_port.SelectedItem.ToString)

        Channel = Int16.Parse(comboBox_channel.SelectedItem.ToString) '設定callback要所要顯示圖片的Channel
        ' Each channel gets one bit: channel 0 gives mask 1, and channel 3 gives mask 8.
        Dim Channel_Mask As Short = 2 ^ Channel
        Video_Format = comboBox_format.SelectedIndex
        ' Each colour choice sets three matching values: the library's colour code, the bytes per
        ' pixel used for the stride, and the GDI+ format. Any other index keeps the previous
        ' values.
        Select Case comboBox_color.SelectedIndex
            Case 0
                Color_Format = &H1
                Byte_Pixel = 1
                m_color = PixelFormat.Format8bppIndexed
            Case 1
                Color_Format = &H2
                Byte_Pixel = 2
                m_color = PixelFormat.Format16bppRgb555
            Case 2
                Color_Format = &H0
                Byte_Pixel = 2
                m_color = PixelFormat.Format16bppRgb565
            Case 3
                Color_Format = &H3
                Byte_Pixel = 3
                m_color = PixelFormat.Format24bppRgb
            Case 4
                Color_Format = &H4
                Byte_Pixel = 4
                m_color = PixelFormat.Format32bppRgb
            Case Else
                Exit Select
        End Select

        '停止所有Channel
        For i = 0 To Max_Port - 1
            AngeloRTV_Capture_Stop(i)
        Next i

        '取消原設定Callback
        AngeloRTV_Set_Callback(PortNo, Nothing)
        ' The counter is reset while no callback is registered, so the count shown restarts at 1
        ' with the first frame of the new session.
        Int_Count = 0
        '設定Callback
        AngeloRTV_Set_Callback(PortNo, mycallback)

        AngeloRTV_Set_Color_Format(PortNo, Color_Format) '設定格式
        AngeloRTV_Set_Video_Format(PortNo, Video_Format) '設定格式
        AngeloRTV_Select_Channel(PortNo, Channel_Mask) '設定Channel
    End Sub

    Private Sub Form1_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        mycallback = New CallBack(AddressOf CallBackProc)
        m_handle = Me.Handle
        comboBox_color.SelectedIndex = 0
        comboBox_port.SelectedIndex = 0
        comboBox_format.SelectedIndex = 0
        comboBox_channel.SelectedIndex = 0
        radioButton_callback.Checked = True

        Dim i As Integer

        ' The loop stops at the first port whose AngeloRTV_Initial call returns True and reports
        ' that index; if no call returns True, no message is shown.
        For i = 0 To Max_Port - 1
            '初始Angeo庫函式，Comport=0~3,Memory Port=4~7
            If AngeloRTV_Initial(i) Then
                MessageBox.Show("Total No. of AngeloRTV Port = " + i.ToString())
                Exit For
            End If
        Next i
    End Sub

    Private Sub button_continue_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles button_continue.Click

        captureimage()
        ' The second argument is the only difference between the two start buttons: -1 here and 1
        ' in button_one_Click.
        AngeloRTV_Capture_Start(PortNo, -1)

    End Sub


    Private Sub button_one_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles button_one.Click

        captureimage()
        AngeloRTV_Capture_Start(PortNo, 1)

    End Sub

    Private Sub button_save_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles button_save.Click
        saveFileDialog1.Filter = "Color TIF Files (*.tif)|*.tif|Color BMP Files (*.bmp)|*.bmp|Jpeg Files (*.jpg)|*.jpg"
        saveFileDialog1.Title = "Save an Image File"
        saveFileDialog1.FileName = "Image"
        If saveFileDialog1.ShowDialog() = DialogResult.OK AndAlso saveFileDialog1.FileName <> "" Then
            ' FilterIndex is 1-based and follows the filter order, mapping TIF, BMP and JPEG to
            ' the library's format codes 0, 1 and 2.
            Select Case saveFileDialog1.FilterIndex
                '儲存為不同格式
                Case 1
                    AngeloRTV_Save_File(PortNo, saveFileDialog1.FileName, 0, 0) 'Tiff with no compression
                Case 2
                    AngeloRTV_Save_File(PortNo, saveFileDialog1.FileName, 1, 0) 'Bmp with no compression
                Case 3
                    AngeloRTV_Save_File(PortNo, saveFileDialog1.FileName, 2, 50) 'Jpeg with 50% quality
            End Select
        End If

    End Sub

    Private Sub button_stop_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles button_stop.Click
        ' Only the selected port is stopped, and its callback stays registered.
        AngeloRTV_Capture_Stop(PortNo)
    End Sub

    Private Sub Form1_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed

        Dim i As Integer
        ' Each port is stopped before it is closed; afterwards the callback is cleared only for
        ' the last selected port.
        For i = 0 To Max_Port - 1
            AngeloRTV_Capture_Stop(i)
            AngeloRTV_Close(i)
        Next i

        '取消原設定Callback
        AngeloRTV_Set_Callback(PortNo, Nothing)
    End Sub
End Class
