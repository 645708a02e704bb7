' Wraps one registry key held in Key; each Open method closes any key already held first, and
' close releases it. With no key open, writes are dropped and reads return the caller's default.
' OpenSubKey with one argument gives a read-only key, so writing needs OpenForWrite, which creates
' the path under the current user if absent.
Option Strict On
Option Explicit On 

Namespace ADbasic6
Friend Class ClassReg
	Friend Key As Microsoft.Win32.RegistryKey

	Public Sub OpenForRead_LOCAL_MACHINE(ByVal Pfad As String)
		If Not (Key Is Nothing) Then
			Key.Close()
		End If
		Key = Microsoft.Win32.Registry.LocalMachine.OpenSubKey(Pfad)
	End Sub

	Public Sub OpenForRead(ByVal Pfad As String)
		If Not (Key Is Nothing) Then
			Key.Close()
		End If
		Key = Microsoft.Win32.Registry.CurrentUser.OpenSubKey(Pfad)
	End Sub

	Public Sub OpenForWrite(ByVal Pfad As String)
		If Not (Key Is Nothing) Then
			Key.Close()
		End If
		Key = Microsoft.Win32.Registry.CurrentUser.CreateSubKey(Pfad)
	End Sub

	Public Sub close()
		If Not (Key Is Nothing) Then
			Key.Close()
			Key = Nothing
		End If
	End Sub

	''' <summary>
	''' With no kind given, the registry picks it from the runtime type; strings, including the
	''' Rectangle text below, arrive here.
	''' </summary>
	Public Sub SetValue(ByVal name As String, ByVal value As Object)
		If Not (Key Is Nothing) Then
			Key.SetValue(name, value)
		End If
	End Sub

	Public Sub SetValue(ByVal name As String, ByVal value As Integer)
		If Not (Key Is Nothing) Then
			Key.SetValue(name, value, Microsoft.Win32.RegistryValueKind.DWord)
		End If
	End Sub

	''' <summary>
	''' Rectangle(10, 20, 300, 200) is stored as "10 20 300 200", the form the Rectangle getValue
	''' parses back.
	''' </summary>
	Public Sub SetValue(ByVal name As String, ByVal value As System.Drawing.Rectangle)
		Me.SetValue(name, String.Format("{0} {1} {2} {3}", value.X, value.Y, value.Width, value.Height))
	End Sub

	Public Function getValue(ByVal name As String, ByVal DefaultValue As String) As String
		If Key Is Nothing Then
			Return DefaultValue
		Else
			Try
				Dim R As String = CStr(Key.GetValue(name))
				If R Is Nothing Then
					Return DefaultValue
				Else
					Return R
				End If
			Catch ex As Exception
				Return DefaultValue
			End Try
		End If
	End Function

	''' <summary>
	''' CStr lets a DWord 5 and a string "5" both read as 5; text CInt rejects yields the default.
	''' </summary>
	Public Function getValue(ByVal name As String, ByVal DefaultValue As Integer) As Integer
		If Key Is Nothing Then
			Return DefaultValue
		Else
			Try
				Dim R As String = CStr(Key.GetValue(name))
				If R Is Nothing Then
					Return DefaultValue
				Else
					Return CInt(R)
				End If
			Catch ex As Exception
				Return DefaultValue
			End Try
		End If
	End Function
	''' <summary>
	''' CBool turns a stored 0 into False and other numbers into True, and also takes "True"/"False"
	''' text.
	''' </summary>
	Public Function getValue(ByVal name As String, ByVal DefaultValue As Boolean) As Boolean
		If Key Is Nothing Then
			Return DefaultValue
		Else
			Try
				Dim R As Object = Key.GetValue(name)
				If R Is Nothing Then
					Return DefaultValue
				Else
					Return CBool(R)
				End If
			Catch ex As Exception
				Return DefaultValue
			End Try
		End If
	End Function


	Public Function getValue(ByVal name As String, _
			 ByVal Defaultvalue As System.Drawing.Rectangle) As System.Drawing.Rectangle
		' Reads through the global Reg, not this instance, so the key open there is the one
		' consulted.
		Dim temp As String() = Reg.getValue(name, "").Split(" "c)
		' A missing value splits into one empty part, so it returns the default.
		If temp.GetLength(0) = 4 Then
			Dim tempint(0 To 3) As Integer
			Dim done As Boolean = True
			For i = 0 To 3
				Try
					tempint(i) = Integer.Parse(temp(i))
				Catch ex As Exception
					done = False
				End Try
			Next
			If done Then
				Return New Drawing.Rectangle(tempint(0), tempint(1), tempint(2), tempint(3))
			End If
		End If
		Return Defaultvalue
	End Function

End Class
End Namespace
