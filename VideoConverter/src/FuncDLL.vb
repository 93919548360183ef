' Declares the native entry points the converter calls: encoder, render, seek and media-probe
' functions exported by EncoderDLL.dll under VideoConverter_ names, and window, keyboard and hook
' functions from user32. Each method has an empty body and is bound by DllImport, so argument
' types and order must match the native exports exactly. The nested classes, enums and delegate
' supply the layouts, flag values and callback shape these calls take.
Imports System.Runtime.InteropServices

Namespace VideoConverter
	Public Class FuncDLL


		''' <summary>
		''' ConverterManager calls this both to stop one job and to stop the whole run, and ignores
		''' the returned value.
		''' </summary>
		<DllImport("EncoderDLL.dll", CallingConvention := CallingConvention.StdCall, EntryPoint := "VideoConverter_Abort")> _
		Public Overloads Shared Function AbortVideo() As Integer
		End Function

		<DllImport("user32.dll")> _
		Public Overloads Shared Function AnimateWindow(hWndWindow As IntPtr, dwTime As Integer, dwFlags As AnimateIdentity) As Boolean
		End Function

		''' <summary>
		''' Passes an event on to the next hook in the chain, with idHook being the value
		''' SetWindowsHookEx returned.
		''' </summary>
		<DllImport("user32.dll", CharSet:=CharSet.Auto, CallingConvention:=CallingConvention.StdCall)> _
		Public Shared Function CallNextHookEx(idHook As Integer, nCode As Integer, wParam As Integer, lParam As IntPtr) As Integer
		End Function

		''' <summary>
		''' Bound to VideoConverter_GetCurrentBitmap; all five arguments are ByRef, so the encoder
		''' writes back a buffer pointer with its width, height, stride and format.
		''' </summary>
		<DllImport("EncoderDLL.dll", CallingConvention := CallingConvention.StdCall, EntryPoint := "VideoConverter_GetCurrentBitmap")> _
		Public Overloads Shared Sub ClipPicture(ByRef buffer As IntPtr, ByRef width As Integer, ByRef height As Integer, ByRef stride As Integer, ByRef format As Integer)
		End Sub

		<DllImport("EncoderDLL.dll", CallingConvention := CallingConvention.StdCall, EntryPoint := "VideoConverter_Destory")> _
		Public Overloads Shared Sub Destory()
		End Sub

		''' <summary>
		''' GetConvertProgress reports this value against GetDuration while a run is active.
		''' </summary>
		<DllImport("EncoderDLL.dll", CallingConvention := CallingConvention.StdCall, EntryPoint := "VideoConverter_GetCurrentTime")> _
		Public Overloads Shared Function GetCurrentTime() As Long
		End Function

		''' <summary>
		''' Callers that omit flags pass 1027.
		''' </summary>
		<DllImport("User32.dll", CharSet:=CharSet.Auto)> _
		Public Overloads Shared Function GetDCEx(hWnd As IntPtr, hRegion As IntPtr, <[Optional], DefaultParameterValue(1027)> flags As UInteger) As IntPtr
		End Function

		<DllImport("EncoderDLL.dll", CallingConvention := CallingConvention.StdCall, EntryPoint := "VideoConverter_GetDuration")> _
		Public Overloads Shared Function GetDuration() As Long
		End Function

		<DllImport("User32.dll")> _
		Public Overloads Shared Function GetKeyState(vKey As Integer) As Short
		End Function

		''' <summary>
		''' File and folder names are raw pointers, so callers marshal the strings themselves. The
		''' encoder writes a pointer into mediaInfo, and videodisable defaults to 0.
		''' </summary>
		<DllImport("EncoderDLL.dll", CallingConvention := CallingConvention.StdCall, EntryPoint := "VideoConverter_GetMediaInfo")> _
		Public Overloads Shared Function GetMediaInfo(fileName As IntPtr, tempFolder As IntPtr, <Out> ByRef mediaInfo As IntPtr, <[Optional], DefaultParameterValue(0)> videodisable As Integer) As Integer
		End Function

		''' <summary>
		''' Same arguments as GetMediaInfo, with a time in place of videodisable, bound to
		''' VideoConverter_GetMediaInfo2.
		''' </summary>
		<DllImport("EncoderDLL.dll", CallingConvention := CallingConvention.StdCall, EntryPoint := "VideoConverter_GetMediaInfo2")> _
		Public Overloads Shared Function GetMediaInfoImg(fileName As IntPtr, tempFolder As IntPtr, <Out> ByRef mediaInfo As IntPtr, time As Long) As Integer
		End Function

		<DllImport("EncoderDLL.dll", CallingConvention := CallingConvention.StdCall, EntryPoint := "VideoConverter_Resume")> _
		Public Shared Overloads Function ResumeVideo() As Integer
		End Function

		''' <summary>
		''' ConverterManager sends MSG_CONVERTER_CHANGE to a playlist item's window with the new
		''' state in wParam; SendMessage returns only after that window has handled it.
		''' </summary>
		<DllImport("User32.dll")> _
		Public Overloads Shared Function SendMessage(hWnd As IntPtr, Msg As Integer, wParam As Integer, lParam As IntPtr) As Integer
		End Function

		<DllImport("EncoderDLL.dll", CallingConvention := CallingConvention.StdCall, EntryPoint := "VideoConverter_Render_SetCrop")> _
		Public Overloads Shared Sub SetCrop(x As Integer, y As Integer, w As Integer, h As Integer)
		End Sub

		''' <summary>
		''' Named SetCurrentTime here but bound to VideoConverter_RenderSeek.
		''' </summary>
		<DllImport("EncoderDLL.dll", CallingConvention := CallingConvention.StdCall, EntryPoint := "VideoConverter_RenderSeek")> _
		Public Overloads Shared Function SetCurrentTime(newTime As Long) As Integer
		End Function

		<DllImport("User32.dll")> _
		Public Overloads Shared Function SetFocus(hWnd As IntPtr) As IntPtr
		End Function

		<DllImport("EncoderDLL.dll", CallingConvention := CallingConvention.StdCall, EntryPoint := "VideoConverter_SetMsgHWND")> _
		Public Overloads Shared Sub SetMessageHwind(hMsgWind As IntPtr)
		End Sub

		<DllImport("EncoderDLL.dll", CallingConvention := CallingConvention.StdCall, EntryPoint := "VideoConverter_Render_SetWatermark")> _
		Public Overloads Shared Sub SetWatermark(cx As Integer, cy As Integer, cwidth As Integer, cheight As Integer)
		End Sub

		<DllImport("user32.dll", ExactSpelling:=True, CharSet:=CharSet.Auto)> _
		Public Shared Overloads Function SetWindowPos(hWnd As HandleRef, hWndInsertAfter As HandleRef, x As Integer, y As Integer, cx As Integer, cy As Integer, flags As Integer) As Boolean
		End Function

		''' <summary>
		''' The delegate given as lpfn is marshaled to a native function pointer, so it must stay
		''' referenced for as long as the hook is installed, or the garbage collector may reclaim
		''' it.
		''' </summary>
		<DllImport("user32.dll", CharSet:=CharSet.Auto, SetLastError:=True, CallingConvention:=CallingConvention.StdCall)> _
		Public Shared Overloads Function SetWindowsHookEx(idHook As Integer, lpfn As HookProc, hMod As IntPtr, dwThreadId As Integer) As Integer
		End Function

		''' <summary>
		''' mediaItems points to count MediaItem structures placed back to back, and convertOption
		''' points to one ConvertOption. ConverterManager passes no render parent, zero render size
		''' and an item window as hMsg, and treats a non-zero return as failure.
		''' </summary>
		<DllImport("EncoderDLL.dll", CallingConvention := CallingConvention.StdCall, EntryPoint := "VideoConverter_Convert")> _
		Public Overloads Shared Function [StartConvert](mediaItems As IntPtr, count As Integer, convertOption As IntPtr, hRendParent As IntPtr, C_rendWidth As Integer, C_rendHeight As Integer, hMsg As IntPtr) As Integer
		End Function

		<DllImport("user32.dll", CharSet:=CharSet.Auto, SetLastError:=True, CallingConvention:=CallingConvention.StdCall)> _
		Public Shared Overloads Function UnhookWindowsHookEx(idHook As Integer) As Integer
		End Function

		<DllImport("EncoderDLL.dll", CallingConvention := CallingConvention.StdCall, EntryPoint := "VideoConverter_Pause")> _
		Public Overloads Shared Function VideoPause() As Integer
		End Function

		''' <summary>
		''' Bound to VideoConverter_Render; iCount sits between the main window size and the crop
		''' window arguments, so positional calls must keep that order.
		''' </summary>
		<DllImport("EncoderDLL.dll", CallingConvention := CallingConvention.StdCall, EntryPoint := "VideoConverter_Render")> _
		Public Overloads Shared Function VideoPlayer(items As IntPtr, hParent As IntPtr, mWindowWidth As Integer, mWindowHeight As Integer, iCount As Integer, _
			hCorpParent As IntPtr, mCropWindowWidth As Integer, mCropWindowHeight As Integer) As Integer
		End Function

		<StructLayout(LayoutKind.Sequential)> _
		Public Class MouseLLHookPoint
			Public x As Integer
			Public y As Integer
		End Class

		''' <summary>
		''' Sequential layout keeps the fields in declaration order when the class is marshaled.
		''' </summary>
		<StructLayout(LayoutKind.Sequential)> _
		Public Class MouseLLHookStruct
			Public pt As MouseLLHookPoint
			Public mouseData As Integer
			Public flags As Integer
			Public time As Integer
			Public dwExtraInfo As Integer
		End Class

		''' <summary>
		''' Each value is a distinct power of two, so flags for AnimateWindow's dwFlags can be
		''' combined with Or.
		''' </summary>
		Public Enum AnimateIdentity As Integer
			AW_ACTIVATE = 131072
			AW_BLEND = 524288
			AW_CENTER = 16
			AW_HIDE = 65536
			AW_HOR_NEGATIVE = 2
			AW_HOR_POSITIVE = 1
			AW_SLIDE = 262144
			AW_VER_NEGATIVE = 8
			AW_VER_POSITIVE = 4
		End Enum

		''' <summary>
		''' Virtual-key codes passed to GetKeyState.
		''' </summary>
		Public Enum KeyAction As Integer
			''' <summary>
			''' Only the left mouse button code is defined.
			''' </summary>
			VK_LBUTTON = 1
		End Enum

		''' <summary>
		''' Callback shape that SetWindowsHookEx takes as lpfn.
		''' </summary>
		Public Delegate Function HookProc(nCode As Integer, wParam As Integer, lParam As IntPtr) As Integer

	End Class
End Namespace
