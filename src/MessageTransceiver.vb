' Wraps a native messaging library. Private declarations bind to its wide-character exports with
' the Cdecl convention. Public functions offer a start call that returns 0 on success and a send
' call that turns the returned pointer into a string.
Imports System.Runtime.InteropServices

Module MessageTransceiver
    ''' <summary>
    ''' メッセージ送受信の準備をする
    ''' </summary>
    ''' <param name="MyName">送受信の名前</param>
    ''' <returns>成功時は0</returns>
    <DllImport("MessageTransceiver.dll", EntryPoint:="MessageTransceiver_StartW", CallingConvention:=CallingConvention.Cdecl)>
    Private Function _MessageTransceiver_Start(<MarshalAs(UnmanagedType.LPWStr)> ByVal MyName As String) As Integer
    End Function

    ''' <summary>
    ''' メッセージを送信し戻り値(ポインタ)を得る
    ''' </summary>
    ''' <param name="Destination">送信先</param>
    ''' <param name="Message">送信内容</param>
    ''' <param name="result">成否結果</param>
    ''' <returns>戻り値(ポインタ)</returns>
    <DllImport("MessageTransceiver.dll", EntryPoint:="MessageTransceiver_SendMessageBlockingW", CallingConvention:=CallingConvention.Cdecl)>
    Private Function _MessageTransceiver_SendMessageBlocking(<MarshalAs(UnmanagedType.LPWStr)> ByVal Destination As String, <MarshalAs(UnmanagedType.LPWStr)> ByVal Message As String, ByRef result As Integer) As IntPtr
    End Function

    ''' <summary>
    ''' メッセージ送受信の準備をする
    ''' </summary>
    ''' <param name="MyName">送受信の名前</param>
    ''' <returns>成功時は0</returns>
    Public Function MessageTransceiver_Start(ByVal MyName As String) As Integer
        MessageTransceiver_Start = _MessageTransceiver_Start(MyName)
    End Function

    ''' <summary>
    ''' メッセージを送信し戻り値(文字列)を得る
    ''' </summary>
    ''' <param name="Destination">送信先</param>
    ''' <param name="Message">送信内容</param>
    ''' <returns>戻り値(文字列)</returns>
    Public Function MessageTransceiver_SendMessageBlocking(ByVal Destination As String, ByVal Message As String) As String
        ' The native success flag comes back through the ByRef argument, but a literal 0 is passed
        ' in. So the flag is discarded, and callers judge the outcome only from the reply text.
        MessageTransceiver_SendMessageBlocking = StrFromPtr(_MessageTransceiver_SendMessageBlocking(Destination, Message, 0))
    End Function

    Private Function StrFromPtr(ByVal lpStr As IntPtr) As String
        Dim Result As String
        ' A zero pointer becomes the text "(null)" rather than Nothing. Callers that compare the
        ' reply with "OK" therefore still receive a non-OK string.
        If lpStr = IntPtr.Zero Then
            Result = "(null)"
        Else
            ' Reads a null-terminated UTF-16 string, which matches the wide-character (W) entry
            ' points declared above.
            Result = Marshal.PtrToStringUni(lpStr)
        End If
        StrFromPtr = Result
    End Function
End Module
