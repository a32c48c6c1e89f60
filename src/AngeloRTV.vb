''' <summary>
''' The driver's callback: the buffer of a captured frame and the port it came from.
''' </summary>
Public Delegate Sub CallBack(ByVal BufferAddress As IntPtr, ByVal PortNo As Short)

''' <summary>
''' The functions of the capture card's driver library, AngeloRTV.dll. Each returns 0 for success
''' and nonzero for failure.
''' </summary>
Public Module AngeloRTV
    Public Declare Function AngeloRTV_Initial Lib "AngeloRTV.dll" (ByVal PortNo As Short) As Integer
    Public Declare Function AngeloRTV_Close Lib "AngeloRTV.dll" (ByVal PortNo As Short) As Integer
    Public Declare Function AngeloRTV_Set_Callback Lib "AngeloRTV.dll" (ByVal PortNo As Short, ByVal Callback As CallBack) As Integer
    Public Declare Function AngeloRTV_Set_Color_Format Lib "AngeloRTV.dll" (ByVal PortNo As Short, ByVal Color_Format As Byte) As Integer
    Public Declare Function AngeloRTV_Set_Video_Format Lib "AngeloRTV.dll" (ByVal PortNo As Short, ByVal Video_Format As Byte) As Integer
    ''' <param name="Channel">A one-bit mask: 1, 2, 4 or 8 for channel 0..3.</param>
    Public Declare Function AngeloRTV_Select_Channel Lib "AngeloRTV.dll" (ByVal PortNo As Short, ByVal Channel As Short) As Integer
    ''' <param name="Count">The number of frames, or -1 to capture until AngeloRTV_Capture_Stop.</param>
    Public Declare Function AngeloRTV_Capture_Start Lib "AngeloRTV.dll" (ByVal PortNo As Short, ByVal Count As Integer) As Integer
    Public Declare Function AngeloRTV_Capture_Stop Lib "AngeloRTV.dll" (ByVal PortNo As Short) As Integer
    Public Declare Function AngeloRTV_Get_Frame Lib "AngeloRTV.dll" (ByVal PortNo As Short, ByRef Image As IntPtr, ByRef Width As Integer, ByRef Height As Integer, ByRef Status As Integer) As Integer
    ''' <param name="FileType">0 TIFF, 1 BMP or 2 JPEG.</param>
    ''' <param name="Quality">The JPEG quality, 0 to 100.</param>
    Public Declare Function AngeloRTV_Save_File Lib "AngeloRTV.dll" (ByVal PortNo As Short, ByVal FileName As String, ByVal FileType As Integer, ByVal Quality As Integer) As Integer
End Module
