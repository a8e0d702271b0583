Option Explicit On
Option Strict On
Option Infer Off

Imports System.Runtime.InteropServices

Namespace DriverIO

	''' <summary>
	''' A pseudo-terminal standing for a COM line on Linux (e.g. made by socat). It has no modem
	''' lines, so Mono's SerialPort refuses to open it (setting DTR fails with ENOTTY); it is used
	''' through libc instead.
	''' </summary>
	Friend NotInheritable Class PseudoTerminal
		Implements IDisposable

		Private Const O_RDWR As Integer = &H2
		Private Const O_NOCTTY As Integer = &H100
		Private Const POLLIN As Short = &H1
		Private Const EINTR As Integer = 4

		<StructLayout(LayoutKind.Sequential)>
		Private Structure PollFd
			Public Fd As Integer
			Public Events As Short
			Public REvents As Short
		End Structure

		<DllImport("libc", EntryPoint:="open", SetLastError:=True)>
		Private Shared Function sysOpen(ByVal path As String, ByVal flags As Integer) As Integer
		End Function

		<DllImport("libc", EntryPoint:="close")>
		Private Shared Function sysClose(ByVal fd As Integer) As Integer
		End Function

		<DllImport("libc", EntryPoint:="read", SetLastError:=True)>
		Private Shared Function sysRead(ByVal fd As Integer, ByVal buffer() As Byte, ByVal count As IntPtr) As IntPtr
		End Function

		<DllImport("libc", EntryPoint:="write", SetLastError:=True)>
		Private Shared Function sysWrite(ByVal fd As Integer, ByVal buffer() As Byte, ByVal count As IntPtr) As IntPtr
		End Function

		<DllImport("libc", EntryPoint:="poll", SetLastError:=True)>
		Private Shared Function sysPoll(ByRef fds As PollFd, ByVal nfds As IntPtr, ByVal timeout As Integer) As Integer
		End Function

		Private mFd As Integer = -1

		Public Sub New(ByVal path As String)
			mFd = sysOpen(path, O_RDWR Or O_NOCTTY)
			If mFd < 0 Then failed(path)
		End Sub

		Public Sub Write(ByVal bytes() As Byte)
			If sysWrite(mFd, bytes, New IntPtr(bytes.Length)).ToInt32 <> bytes.Length Then failed("write")
		End Sub

		''' <summary>
		''' Waits at most timeout ms for input; returns the bytes read, 0 when none came.
		''' </summary>
		Public Function Read(ByVal buffer() As Byte, ByVal timeout As Integer) As Integer
			Dim pfd As New PollFd With {.Fd = mFd, .Events = POLLIN}
			Dim ready As Integer = sysPoll(pfd, New IntPtr(1), timeout)
			' A signal (Mono's own, e.g. to suspend threads for the GC) ends the wait early: no input.
			If ready < 0 AndAlso Marshal.GetLastWin32Error() = EINTR Then Return 0
			If ready < 0 Then failed("poll")
			If ready = 0 Then Return 0
			Dim count As Integer = sysRead(mFd, buffer, New IntPtr(buffer.Length)).ToInt32
			If count < 0 Then failed("read")
			Return count
		End Function

		Public Sub Dispose() Implements IDisposable.Dispose
			If mFd >= 0 Then sysClose(mFd)
			mFd = -1
		End Sub

		Private Shared Sub failed(ByVal what As String)
			Throw New IO.IOException(what & ": " & New ComponentModel.Win32Exception(Marshal.GetLastWin32Error()).Message)
		End Sub

	End Class

End Namespace
