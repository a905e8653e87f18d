' Routes register reads and writes for a device to one of four transports (TCP, UDP, FTDI USB2 or
' USB3), chosen by the connection flags in the Form1.DeviceParams passed by reference. The connect
' functions try one transport and fall back to the other: UDP then TCP for LAN, USB2 then USB3 for
' USB. They set the flags that later calls dispatch on. Higher-level helpers build on
' ReadRegister, WriteRegister and ReadRegisterBurst to assemble 48-bit histogram bins, read scaled
' 4x4 matrices and get or set single configuration registers. ReadMatrix and getsensmode share the
' scratch field DummyUInt16 on each instance.
Imports System.Numerics
Imports System.Threading
Imports MathNet.Numerics
Imports MathNet.Numerics.LinearAlgebra
Imports FTD3XXWU_NET
Imports FTD2XX_NET
Imports System.Net
Imports System.Net.Sockets
Imports System.IO.Ports


Public Class PM_COM

	''' <summary>
	''' One object per transport is created for each PM_COM instance, and every device handled
	''' through this instance shares them.
	''' </summary>
	Dim USB3 As COM_USB3 = New COM_USB3
	Dim USB2 As COM_USB2 = New COM_USB2
	Dim TCP As COM_TCP = New COM_TCP
	Dim UDP As COM_UDP = New COM_UDP
	''' <summary>
	''' Scratch target for ReadMatrix and getsensmode; it holds whatever either of them read last.
	''' </summary>
	Dim DummyUInt16 As UInt16

	Public Const RegNonNormPowerReference As UInt16 = 550

	''' <summary>
	''' These values are written unchanged to RegNormierung, and GetNormalization clamps any read
	''' value above 2 to Exact.
	''' </summary>
	Public Enum NormalizationCode
		NonNormalized = 0 'TCPLen = 17, DataLen = 2
		Standard = 1 'TCPLen = 21, DataLen = 4
		Exact = 2 'TCPLen = 21, DataLen = 4
	End Enum

	Public Const RegNormierung As UInt16 = 558
	Public Const RegPowerLeftShift As UInt16 = 586
	''' <summary>
	''' Holds the optical frequency times 100, the same scaling GetMMinv applies before writing it.
	''' </summary>
	Public Const RegOptFrequency As UInt16 = 581
	Private Sub AddToLog(ByVal LogStr As String)
		' vbCr is appended so each call ends its own line in the log file.
		Form1.AddToLogFile(Form1.LOGFILE_FULLPATHNAME, LogStr + vbCr)
	End Sub
	Private Sub AddToDebugFile(ByVal filename As String, ByVal LogString As String)
	End Sub

	''' <summary>
	''' USB2 and USB3 append to one shared list, so USB2 entries come first. The result is 0 if
	''' either driver reported 0, otherwise -3 and DevDesc is left as it was. A driver exception
	''' shows a message box and leaves that driver's status at -3, so the other driver can still
	''' supply the list.
	''' </summary>
	Public Function USB_CreateList(ByRef DevDesc As List(Of String)) As Integer
		USB_CreateList = -3
		Dim StatusUSB3 As Integer = -3
		Dim StatusUSB2 As Integer = -3
		Dim PortList As List(Of String) = New List(Of String)
		AddToDebugFile("comdebug.txt", " ")
		AddToDebugFile("comdebug.txt", "call USB2.AppendList")
		Try
			StatusUSB2 = USB2.AppendList(PortList)
		Catch ex As Exception
			MsgBox("Can't access FT2 driver: " + vbCrLf + ex.Message)
		End Try
		AddToDebugFile("comdebug.txt", "StatusUSB2=" & StatusUSB2)
		AddToDebugFile("comdebug.txt", "call USB3.AppendList")
		Try
			StatusUSB3 = USB3.AppendList(PortList)
		Catch ex As Exception
			MsgBox("Can't access FT3 driver: " + vbCrLf + ex.Message)
		End Try
		AddToDebugFile("comdebug.txt", "StatusUSB3=" & StatusUSB3)
		If StatusUSB2 = 0 Or StatusUSB3 = 0 Then
			USB_CreateList = 0
			AddToDebugFile("comdebug.txt", "Copy DevList")
			' The caller's variable is made to point at PortList rather than having entries copied
			' into its existing list.
			DevDesc = PortList
			For Each name As String In DevDesc
				AddToDebugFile("comdebug.txt", name)
			Next
			AddToDebugFile("comdebug.txt", "End")
		Else
			AddToDebugFile("comdebug.txt", "Error: No List")
		End If
		AddToDebugFile("comdebug.txt", " ")
	End Function

	Function USB_Disconnect(ByRef Dev As Form1.DeviceParams) As Integer
		' If both USB flags are set, the USB3 result overwrites the USB2 one; with neither set the
		' result stays -3.
		USB_Disconnect = -3
		If Dev.IsConnectedByUSB2 = True Then
			USB_Disconnect = USB2.Disconnect(Dev)
		End If
		If Dev.IsConnectedByUSB3 = True Then
			USB_Disconnect = USB3.Disconnect(Dev)
		End If
	End Function

	'Ethernet / LAN Funktionen
	Public Function LAN_Connect(ByRef Dev As Form1.DeviceParams) As Integer
		AddToLog(Now.ToString)
		AddToLog("LAN_Connect to " & Dev.LastDeviceIP)
		' The UDP endpoint always uses port 5024. IPAddress.Parse throws on a malformed
		' LastDeviceIP, and nothing here catches it.
		Dev.UdpDev = New IPEndPoint(IPAddress.Parse(Dev.LastDeviceIP), 5024)
		Dim Errormessage As String = ""
		LAN_Connect = 0
		' A positive result means success. TCP is tried only when UDP fails, and the logged
		' Errormessage then comes from the TCP attempt.
		LAN_Connect = UDP.Connect(Dev.UdpDev, Dev.LastDeviceDescr, Errormessage)
		If LAN_Connect > 0 Then
			Dev.IsConnectedByUDP = True
		Else
			LAN_Connect = TCP.Connect(Dev.TcpDev, Dev.LastDeviceIP, Dev.LastDeviceDescr, Errormessage)
			If LAN_Connect > 0 Then
				Dev.IsConnectedByTCP = True
			End If
		End If

		If LAN_Connect > 0 Then
			AddToLog("Successfully connected to device " & Dev.LastDeviceDescr & ".")
		Else
			AddToLog("Could not connect device " & Dev.LastDeviceDescr & ".")
			AddToLog(Errormessage)
		End If
	End Function

	Public Function LAN_Disconnect(ByRef Dev As Form1.DeviceParams) As Integer
		AddToLog(Now.ToString)
		AddToLog("LAN_Disconnect. ")
		Dim Errormessage As String = ""
		' Both flags are cleared whatever the transports return. An error is logged only when the
		' last Disconnect called returned 0, and the function then reports 1 regardless.
		LAN_Disconnect = 0
		If Dev.IsConnectedByUDP = True Then
			LAN_Disconnect = UDP.Disconnect(Dev.UdpDev, Errormessage)
		End If
		If Dev.IsConnectedByTCP = True Then
			LAN_Disconnect = TCP.Disconnect(Dev.TcpDev, Errormessage)
		End If
		Dev.IsConnectedByUDP = False
		Dev.IsConnectedByTCP = False
		If LAN_Disconnect = 0 Then
			AddToLog(Errormessage)
		End If
		LAN_Disconnect = 1
	End Function

	Public Function USB_Connect(ByRef Dev As Form1.DeviceParams, ByRef DevDescr As String) As Integer
		AddToDebugFile("comdebug.txt", "USB_Connect ")
		' USB success is 0 here, unlike the positive LAN results. If USB2 throws, the value stays
		' -3 and USB3 is still tried. Each attempt's outcome is appended to Form1.USBLogString.
		USB_Connect = -3
		Try
			USB_Connect = USB2.Connect(Dev, DevDescr)
		Catch ex As Exception
			MsgBox("Can't access FT2 driver: " + vbCrLf + ex.Message)
		End Try
		If USB_Connect = 0 Then
			Form1.USBLogString = Form1.USBLogString & "Successfully connected to device via USB2." & vbCr
		Else
			Form1.USBLogString = Form1.USBLogString & "Could not connect device via USB2." & vbCr
			Try
				USB_Connect = USB3.Connect(Dev, DevDescr)
			Catch ex As Exception
				MsgBox("Can't access FT3 driver: " + vbCrLf + ex.Message)
			End Try
			If USB_Connect = 0 Then
				Form1.USBLogString = Form1.USBLogString & "Successfully connected to device via USB3." & vbCr
			Else
				Form1.USBLogString = Form1.USBLogString & "Could not connect device via USB3." & vbCr
			End If
		End If
		AddToDebugFile("comdebug.txt", "  connected to " & DevDescr)
		AddToDebugFile("comdebug.txt", "  ")
	End Function


	Public Function WriteRegister(ByRef LocalDev As Form1.DeviceParams, ByVal RegAddr As UInt16, ByVal RegData As UInt16) As Integer
		' When several flags are set, TCP wins, then UDP, then USB2, then USB3. TCP, UDP and USB2
		' return values pass through unchanged. USB3 FT_OK becomes 1, and any other USB3 status
		' leaves -3.
		WriteRegister = -3
		If LocalDev.IsConnectedByTCP = True Then
			WriteRegister = TCP.WriteRegister(LocalDev.TcpDev, RegAddr, RegData)
		ElseIf LocalDev.IsConnectedByUDP = True Then
			WriteRegister = UDP.WriteRegister(LocalDev.UdpDev, RegAddr, RegData)
		ElseIf LocalDev.IsConnectedByUSB2 = True Then
			AddToDebugFile("comdebug.txt", "USB2.WriteRegister(" & LocalDev.LastDeviceDescr & ", " & RegAddr & ", " & RegData & ")")
			WriteRegister = USB2.WriteRegister(LocalDev, RegAddr, RegData)
			AddToDebugFile("comdebug.txt", "     ok")
		ElseIf LocalDev.IsConnectedByUSB3 = True Then
			If USB3.WriteRegister(LocalDev, RegAddr, RegData) = FTD3XXWU_NET.FTDI.FT_STATUS.FT_OK Then
				WriteRegister = 1
			End If
		Else
			MsgBox("Device not connected.")
		End If
	End Function
	Public Function ReadRegister(ByRef LocalDev As Form1.DeviceParams, ByVal RegAddr As UInt16, ByRef RegData As UInt16) As Integer
		Dim USBRegAddr As UInt16
		Dim USBRegVal As UInt16
		' TCP counts as successful only when its read returns exactly 2, UDP when its read returns
		' a positive value. Each LAN path reads up to twice, then disconnects, reconnects and
		' reads a third time. If that also fails it clears the connection flag, so later calls
		' fall through to the USB branches or the not-connected message.
		ReadRegister = -3
		If LocalDev.IsConnectedByTCP = True Then
			If TCP.ReadRegister(LocalDev.TcpDev, RegAddr, RegData) = 2 Then
				ReadRegister = 1
			ElseIf TCP.ReadRegister(LocalDev.TcpDev, RegAddr, RegData) = 2 Then
				ReadRegister = 1
			Else
				AddToLog("Error at LAN.ReadRegister. Try to reconnect")
				Dim Errorstr As String = ""
				' The reconnect reuses LastDeviceIP and LastDeviceDescr, and its return value is
				' ignored; only the following read decides success.
				TCP.Disconnect(LocalDev.TcpDev, Errorstr)
				TCP.Connect(LocalDev.TcpDev, LocalDev.LastDeviceIP, LocalDev.LastDeviceDescr, Errorstr)
				If TCP.ReadRegister(LocalDev.TcpDev, RegAddr, RegData) = 2 Then
					ReadRegister = 1
					AddToLog("Reconnect succeeded.")
				Else
					TCP.Disconnect(LocalDev.TcpDev, Errorstr)
					AddToLog("Reconnect failed. End communication.")
					LocalDev.IsConnectedByTCP = False
					ReadRegister = -3
				End If
			End If
		ElseIf LocalDev.IsConnectedByUDP = True Then
			If UDP.ReadRegister(LocalDev.UdpDev, RegAddr, RegData) > 0 Then
				ReadRegister = 1
			ElseIf UDP.ReadRegister(LocalDev.UdpDev, RegAddr, RegData) > 0 Then
				ReadRegister = 1
			Else
				AddToLog("Error at LAN.ReadRegister. Try to reconnect")
				Dim Errorstr As String = ""
				UDP.Disconnect(LocalDev.UdpDev, Errorstr)
				UDP.Connect(LocalDev.UdpDev, LocalDev.LastDeviceDescr, Errorstr)
				If UDP.ReadRegister(LocalDev.UdpDev, RegAddr, RegData) > 0 Then
					ReadRegister = 1
					AddToLog("Reconnect succeeded.")
				Else
					UDP.Disconnect(LocalDev.UdpDev, Errorstr)
					AddToLog("Reconnect failed. End communication.")
					LocalDev.IsConnectedByUDP = False
					ReadRegister = -3
				End If
			End If
		ElseIf LocalDev.IsConnectedByUSB2 = True Then
			AddToDebugFile("comdebug.txt", "USB2.ReadRegister(" & LocalDev.LastDeviceDescr & ", " & RegAddr & ")")
			ReadRegister = USB2.ReadRegister(LocalDev, RegAddr, RegData)
			AddToDebugFile("comdebug.txt", "     ok, " & RegData)

		ElseIf LocalDev.IsConnectedByUSB3 = True Then
			' USBRegAddr and USBRegVal receive extra outputs from the USB3 read that this method
			' discards.
			If USB3.ReadRegister(LocalDev, RegAddr, RegData, USBRegAddr, USBRegVal) = FTD3XXWU_NET.FTDI.FT_STATUS.FT_OK Then
				ReadRegister = 1
			End If
		Else
			MsgBox("Device not connected.")
		End If
	End Function

	Public Function ReadRegister(ByRef LocalDev As Form1.DeviceParams, ByVal RegAddr As UInt16(), ByRef RegData As UInt16()) As Integer
		Dim USBRegAddr As UInt16
		Dim USBRegVal As UInt16
		' Unlike the single-register overload, this one makes no retry or reconnect. It passes the
		' LAN and USB2 results through, and maps a USB3 status of 0 to 1.
		ReadRegister = -3
		If LocalDev.IsConnectedByTCP = True Then
			ReadRegister = TCP.ReadRegister(LocalDev.TcpDev, RegAddr, RegData)
		ElseIf LocalDev.IsConnectedByUDP = True Then
			ReadRegister = UDP.ReadRegister(LocalDev.UdpDev, RegAddr, RegData)
		ElseIf LocalDev.IsConnectedByUSB2 = True Then
			ReadRegister = USB2.ReadRegister(LocalDev, RegAddr, RegData)
		ElseIf LocalDev.IsConnectedByUSB3 = True Then
			If USB3.ReadRegister(LocalDev, RegAddr, RegData, USBRegAddr, USBRegVal) = 0 Then
				ReadRegister = 1
			Else
				'Fehler
			End If
		Else
			MsgBox("Device not connected.")
		End If
	End Function

	Public Function ReadRegisterBurst(ByRef LocalDev As Form1.DeviceParams, ByVal RegAddr As UInt16, ByVal RegStart As UInt16, ByVal RegStop As UInt16, ByVal RegData As UInt16, ByRef BurstArr() As UInt16) As Integer
		' TCP and both USB transports receive the whole DeviceParams, while UDP gets only its
		' endpoint. ReadHistogram shows the usage: 742 as RegAddr, an address window such as &H0
		' to &H3FF, and 741 or 743 as RegData.
		ReadRegisterBurst = -3
		If LocalDev.IsConnectedByTCP = True Then
			ReadRegisterBurst = TCP.ReadRegisterBurst(LocalDev, RegAddr, RegStart, RegStop, RegData, BurstArr)
		ElseIf LocalDev.IsConnectedByUDP = True Then
			ReadRegisterBurst = UDP.ReadRegisterBurst(LocalDev.UdpDev, RegAddr, RegStart, RegStop, RegData, BurstArr)
		ElseIf LocalDev.IsConnectedByUSB2 = True Then
			ReadRegisterBurst = USB2.ReadRegisterBurst(LocalDev, RegAddr, RegStart, RegStop, RegData, BurstArr)
		ElseIf LocalDev.IsConnectedByUSB3 = True Then
			If USB3.ReadRegisterBurst(LocalDev, RegAddr, RegStart, RegStop, RegData, BurstArr) = FTD3XXWU_NET.FTDI.FT_STATUS.FT_OK Then
				ReadRegisterBurst = 1
			End If
		Else
			MsgBox("Device not connected.")
		End If
	End Function

	Public Function ReadRegisterFr(ByRef LocalDev As Form1.DeviceParams, ByVal BlockNr As UInt16, ByRef BurstArr() As Byte) As Integer
		' The LAN transports always get mode 0 here. ReadHistogram calls TCP.ReadRegisterFr
		' directly so it can pass its own FrMode.
		ReadRegisterFr = -3
		If LocalDev.IsConnectedByTCP = True Then
			ReadRegisterFr = TCP.ReadRegisterFr(LocalDev, 0, BlockNr, BurstArr)
		ElseIf LocalDev.IsConnectedByUDP = True Then
			ReadRegisterFr = UDP.ReadRegisterFr(LocalDev.UdpDev, 0, BlockNr, BurstArr)
		ElseIf LocalDev.IsConnectedByUSB2 = True Then
			ReadRegisterFr = USB2.ReadRegisterFr(LocalDev, BlockNr, BurstArr)
		ElseIf LocalDev.IsConnectedByUSB3 = True Then
			If USB3.ReadRegisterFr(LocalDev, BlockNr, BurstArr) = FTD3XXWU_NET.FTDI.FT_STATUS.FT_OK Then
				ReadRegisterFr = 1
			End If
		Else
			MsgBox("Device not connected.")
		End If
	End Function

	Public Function ReadRegisterHS(ByRef LocalDev As Form1.DeviceParams, ByVal StartAddr As UInt32, ByVal NumAddr As UInt32, ByRef BurstArr() As UInt16) As Integer
		' The LAN branches return the transport result directly. The USB branches turn FT_OK into
		' 1 and otherwise leave -3. For USB3, SupportsStream selects the asynchronous stream read
		' instead of the HS register read.
		ReadRegisterHS = -3
		If LocalDev.IsConnectedByTCP = True Then
			Return TCP.ReadRegisterHS(LocalDev, StartAddr, NumAddr, BurstArr)
		ElseIf LocalDev.IsConnectedByUDP = True Then
			Return UDP.ReadRegisterHS(LocalDev.UdpDev, StartAddr, NumAddr, BurstArr)
		ElseIf LocalDev.IsConnectedByUSB2 = True Then
			If USB2.ReadRegisterHS(LocalDev, StartAddr, NumAddr, BurstArr) = FTD2XX_NET.FTDI.FT_STATUS.FT_OK Then
				ReadRegisterHS = 1
			End If
		ElseIf LocalDev.IsConnectedByUSB3 = True Then
			Dim FtStatus As FTD3XXWU_NET.FTDI.FT_STATUS
			If LocalDev.SupportsStream = True Then
				FtStatus = USB3.ReadStreamAsync(LocalDev, StartAddr, NumAddr, BurstArr)
			Else
				FtStatus = USB3.ReadRegisterHS(LocalDev, StartAddr, NumAddr, BurstArr)
			End If
			If FtStatus = FTD3XXWU_NET.FTDI.FT_STATUS.FT_OK Then
				ReadRegisterHS = 1
			End If
		Else
			MsgBox("Device not connected:")
		End If
	End Function

	Public Function ReadRegisterHSNeu(ByRef LocalDev As Form1.DeviceParams, ByVal StartAddr As UInt32, ByVal NumAddr As UInt32, ByRef BurstArr() As UInt16) As Integer
		' Only a USB3-only connection is serviced. If any LAN or USB2 flag is set, the result is
		' -3 and no message is shown.
		ReadRegisterHSNeu = -3
		If LocalDev.IsConnectedByTCP = False And LocalDev.IsConnectedByUDP = False Then
			If LocalDev.IsConnectedByUSB2 = False Then
				If LocalDev.IsConnectedByUSB3 = True Then
					If USB3.ReadStreamAsync(LocalDev, StartAddr, NumAddr, BurstArr) = FTD3XXWU_NET.FTDI.FT_STATUS.FT_OK Then
						ReadRegisterHSNeu = 1
					End If
				Else
					MsgBox("Device not connected:")
				End If
			End If
		End If
	End Function

	Public Function ReadHistogram(ByRef LocalDev As Form1.DeviceParams, ByVal FrMode As UInt16, ByRef HistDataArray As Double()) As Integer
		' Each of the 1024 bins is a 48-bit count stored as high, mid and low 16-bit words. Two
		' such sets are read, and each bin keeps the larger of the two. HistDataArray must have at
		' least 1024 elements. Individual read results are not checked. With no flag set the
		' arrays stay zero, so the output is all zeros and the result is -3.
		ReadHistogram = -3
		Dim Kanal1_Low_DataArray As UInt16() = New UInt16(1023) {}
		Dim Kanal1_Mid_DataArray As UInt16() = New UInt16(1023) {}
		Dim Kanal1_High_DataArray As UInt16() = New UInt16(1023) {}
		Dim Kanal2_Low_DataArray As UInt16() = New UInt16(1023) {}
		Dim Kanal2_Mid_DataArray As UInt16() = New UInt16(1023) {}
		Dim Kanal2_High_DataArray As UInt16() = New UInt16(1023) {}
		Dim Kanal1Wert As Double
		Dim Kanal2Wert As Double
		If LocalDev.IsConnectedByTCP = True Then
			Dim DataArray As Byte() = New Byte(2047) {}
			Call TCP.ReadRegisterFr(LocalDev, FrMode, 2, DataArray)
			For i As Integer = 0 To 1023
				' TCP blocks are 2048 bytes of big-endian words: bytes &H01,&H02 at 2i and 2i+1
				' give 1*256+2 = 258.
				Kanal1_High_DataArray(i) = DataArray(2 * i + 1) + DataArray(2 * i) * 256
			Next
			Call TCP.ReadRegisterFr(LocalDev, FrMode, 1, DataArray)
			For i As Integer = 0 To 1023
				Kanal1_Mid_DataArray(i) = DataArray(2 * i + 1) + DataArray(2 * i) * 256
			Next
			Call TCP.ReadRegisterFr(LocalDev, FrMode, 0, DataArray)
			For i As Integer = 0 To 1023
				Kanal1_Low_DataArray(i) = DataArray(2 * i + 1) + DataArray(2 * i) * 256
			Next
			Call TCP.ReadRegisterFr(LocalDev, FrMode, 2, DataArray)
			For i As Integer = 0 To 1023
				Kanal2_High_DataArray(i) = DataArray(2 * i + 1) + DataArray(2 * i) * 256
			Next
			Call TCP.ReadRegisterFr(LocalDev, FrMode, 1, DataArray)
			For i As Integer = 0 To 1023
				Kanal2_Mid_DataArray(i) = DataArray(2 * i + 1) + DataArray(2 * i) * 256
			Next
			Call TCP.ReadRegisterFr(LocalDev, FrMode, 0, DataArray)
			For i As Integer = 0 To 1023
				Kanal2_Low_DataArray(i) = DataArray(2 * i + 1) + DataArray(2 * i) * 256
			Next
			ReadHistogram = 1
		ElseIf LocalDev.IsConnectedByUSB2 = True Or LocalDev.IsConnectedByUSB3 = True Or LocalDev.IsConnectedByUDP = True Then
			' Each window covers 1024 addresses: &H8000-&H83FF for the high words, &H4000-&H43FF
			' for mid and &H0-&H3FF for low. FrMode 1 passes 741 as the last register argument;
			' any other mode passes 743.
			If FrMode = 1 Then
				Call ReadRegisterBurst(LocalDev, 742, &H8000US, &H83FFUS, 741, Kanal1_High_DataArray)
				Call ReadRegisterBurst(LocalDev, 742, &H4000US, &H43FFUS, 741, Kanal1_Mid_DataArray)
				Call ReadRegisterBurst(LocalDev, 742, &H0US, &H3FFUS, 741, Kanal1_Low_DataArray)
				Call ReadRegisterBurst(LocalDev, 742, &H8000US, &H83FFUS, 741, Kanal2_High_DataArray)
				Call ReadRegisterBurst(LocalDev, 742, &H4000US, &H43FFUS, 741, Kanal2_Mid_DataArray)
				Call ReadRegisterBurst(LocalDev, 742, &H0US, &H3FFUS, 741, Kanal2_Low_DataArray)
				ReadHistogram = 1
			Else
				Call ReadRegisterBurst(LocalDev, 742, &H8000US, &H83FFUS, 743, Kanal1_High_DataArray)
				Call ReadRegisterBurst(LocalDev, 742, &H4000US, &H43FFUS, 743, Kanal1_Mid_DataArray)
				Call ReadRegisterBurst(LocalDev, 742, &H0US, &H3FFUS, 743, Kanal1_Low_DataArray)
				Call ReadRegisterBurst(LocalDev, 742, &H8000US, &H83FFUS, 743, Kanal2_High_DataArray)
				Call ReadRegisterBurst(LocalDev, 742, &H4000US, &H43FFUS, 743, Kanal2_Mid_DataArray)
				Call ReadRegisterBurst(LocalDev, 742, &H0US, &H3FFUS, 743, Kanal2_Low_DataArray)
				ReadHistogram = 1
			End If
		End If
		For i As Integer = 0 To 1023
			' The sum is built in Double and stays exact because it is below 2^48, well under
			' 2^53. Example: high 1, mid 0, low 5 gives 4294967296 + 5 = 4294967301.
			Kanal1Wert = Kanal1_High_DataArray(i) * 2 ^ 32 + Kanal1_Mid_DataArray(i) * 2 ^ 16 + Kanal1_Low_DataArray(i)
			Kanal2Wert = Kanal2_High_DataArray(i) * 2 ^ 32 + Kanal2_Mid_DataArray(i) * 2 ^ 16 + Kanal2_Low_DataArray(i)
			HistDataArray(i) = Math.Max(Kanal1Wert, Kanal2Wert)
		Next
	End Function

	Public Function ReadMatrix(ByRef LocalDev As Form1.DeviceParams, ByRef Mat As MathNet.Numerics.LinearAlgebra.Double.DenseMatrix, ByVal regoffset As Integer) As Integer
		' Element (a,b) comes from register 512+regoffset+a+4*b, so the registers are laid out
		' column by column. With regoffset &H6E (110), element (1,2) is register 512+110+1+8 =
		' 631.
		For loopa As Integer = 0 To 3
			For loopb As Integer = 0 To 3
				ReadRegister(LocalDev, 512 + regoffset + loopa + loopb * 4, DummyUInt16)
				' Raw values are offset by 32768, so 0 maps to -32768 and 65535 to 32767. Read
				' status is not checked and the function always returns 1.
				Mat(loopa, loopb) = DummyUInt16 - 32768.0
			Next
		Next
		ReadMatrix = 1
	End Function


	Public Function GetMMinv(ByRef LocalDev As Form1.DeviceParams) As MathNet.Numerics.LinearAlgebra.Double.DenseMatrix
		Dim LocalMatrix As MathNet.Numerics.LinearAlgebra.Double.DenseMatrix = New MathNet.Numerics.LinearAlgebra.Double.DenseMatrix(4, 4)
		ReadMatrix(LocalDev, LocalMatrix, &H6E)
		' Dividing in place by 65536 treats each value as fixed point with 16 fractional bits: raw
		' 49152 becomes 16384/65536 = 0.25.
		LocalMatrix.Divide(65536, LocalMatrix)
		Return LocalMatrix
	End Function

	Public Function GetMMinv(ByRef LocalDev As Form1.DeviceParams, ByVal Frequency As Double) As MathNet.Numerics.LinearAlgebra.Double.DenseMatrix
		' Frequency*100 is converted to the UInt16 parameter with rounding, so 193.414 becomes
		' 19341; results outside 0 to 65535 raise an overflow. The read of the matrix follows the
		' write by at least 1 ms.
		WriteRegister(LocalDev, RegOptFrequency, Frequency * 100)
		Thread.Sleep(1)
		Return GetMMinv(LocalDev)
	End Function


	Public Function SetNormalization(ByRef LocalDev As Form1.DeviceParams, ByVal norm As NormalizationCode) As Integer
		' The enum value is converted to UInt16 and written as is, so Exact is stored as 2.
		SetNormalization = WriteRegister(LocalDev, RegNormierung, norm)
	End Function

	Public Function GetNormalization(ByRef LocalDev As Form1.DeviceParams, ByRef norm As UInt16) As Integer
		GetNormalization = ReadRegister(LocalDev, RegNormierung, norm)
		' A value above 2 is clamped to 2 and written back. The result then reflects that write,
		' not the read.
		If norm > 2 Then
			norm = 2
			GetNormalization = WriteRegister(LocalDev, RegNormierung, norm)
		End If
	End Function

	Public Function SetNonNormPowerRef(ByRef LocalDev As Form1.DeviceParams, ByVal ref As UInt16) As Integer
		' The value is written unchecked, so the caller must supply a valid reference.
		SetNonNormPowerRef = WriteRegister(LocalDev, RegNonNormPowerReference, ref)
	End Function

	Public Function GetNonNormPowerRef(ByRef LocalDev As Form1.DeviceParams, ByRef ref As UInt16) As Integer
		GetNonNormPowerRef = ReadRegister(LocalDev, RegNonNormPowerReference, ref)
	End Function

	Public Function SetMemoryPowerLeftShift(ByRef LocalDev As Form1.DeviceParams, ByVal shift As UInt16) As Integer
		' Like the getter, this only accesses RegPowerLeftShift and does no shifting itself.
		SetMemoryPowerLeftShift = WriteRegister(LocalDev, RegPowerLeftShift, shift)
	End Function

	Public Function GetMemoryPowerLeftShift(ByRef LocalDev As Form1.DeviceParams, ByRef shift As UInt16) As Integer
		GetMemoryPowerLeftShift = ReadRegister(LocalDev, RegPowerLeftShift, shift)
	End Function

	Public Function SetFrequency(ByRef LocalDev As Form1.DeviceParams, ByVal Freq_THzx100 As UInt16) As Integer
		' The value is sent unchanged, so callers must already have multiplied the frequency by
		' 100, as GetMMinv does.
		SetFrequency = WriteRegister(LocalDev, RegOptFrequency, Freq_THzx100)
	End Function

	Public Function GetFrequency(ByRef LocalDev As Form1.DeviceParams, ByRef Freq_THzx100 As UInt16) As Integer
		GetFrequency = ReadRegister(LocalDev, RegOptFrequency, Freq_THzx100)
	End Function

	Public Function setsensmode(ByRef LocalDev As Form1.DeviceParams, ByVal SensitiveModeEn As Form1.SensModeEN) As Integer
		' The mode is written to register 708: OFF writes 1, ON_mode1 writes 0, ON_mode2 writes
		' 16, and any other value, including AUTO, writes 2.
		setsensmode = -3
		Select Case SensitiveModeEn
			Case Form1.SensModeEN.OFF
				setsensmode = WriteRegister(LocalDev, 708, 1)
			Case Form1.SensModeEN.ON_mode1
				setsensmode = WriteRegister(LocalDev, 708, 0)
			Case Form1.SensModeEN.ON_mode2
				setsensmode = WriteRegister(LocalDev, 708, 16)
			Case Else
				setsensmode = WriteRegister(LocalDev, 708, 2)
		End Select
	End Function

	Public Function getsensmode(ByRef LocalDev As Form1.DeviceParams) As Form1.SensModeEN
		' Bits are tested in priority order 2, then 16, then 1, so 3 decodes as AUTO, 17 as
		' ON_mode2 and 0 as ON_mode1. The read status is ignored, so decoding uses whatever
		' DummyUInt16 holds afterwards.
		Call ReadRegister(LocalDev, 708, DummyUInt16)
		If (DummyUInt16 And 2) > 0 Then
			Return Form1.SensModeEN.AUTO
		ElseIf (DummyUInt16 And 16) > 0 Then
			Return Form1.SensModeEN.ON_mode2
		ElseIf (DummyUInt16 And 1) > 0 Then
			Return Form1.SensModeEN.OFF
		Else
			Return Form1.SensModeEN.ON_mode1
		End If
	End Function

End Class
