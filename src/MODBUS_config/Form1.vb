' Configures a sensor over a serial MODBUS RTU link: the form opens a chosen port, reads the
' device's settings into its controls and writes edited settings back. Each request is built in
' TX_Packet by Add_Byte, Add_Float and Add_CRC, after TX_Index and TX_CRC have been reset. SendCmd
' then sends it, gathers the reply into RX_Packet with its own running CRC, and checks it. Read
' All fills the controls from fixed reply offsets and stores the responding address in
' Poll_address, which the write commands then target. Timer1 and its Tick handler provide the
' short waits that SendCmd polls on.
Imports System.Array
Imports System.Text
Imports System.IO
Imports System.IO.Ports
Imports System.BitConverter


Namespace MODBUS_config
Public Class Form1
    ''' <summary>
    ''' Outgoing frame buffer shared by every command builder; TX_Index is both the next free slot
    ''' and, once the frame is complete, the byte count that SendCmd writes.
    ''' </summary>
    Private TX_Packet(200) As Byte
    Private TX_Index As Integer
    ''' <summary>
    ''' Running CRC of the bytes added so far; each builder must set it to &amp;HFFFF before its
    ''' first Add_Byte, or the sent checksum covers stale data.
    ''' </summary>
    Private TX_CRC As Integer
    ''' <summary>
    ''' Reply buffer filled by SendCmd; the read handler decodes fields from fixed offsets in it,
    ''' and RX_Index holds the reply length.
    ''' </summary>
    Private RX_Packet(200) As Byte
    Private RX_Index As Integer
    Private RX_CRC As Integer
    ''' <summary>
    ''' Address that last answered a full read or accepted a full write; the write commands send to
    ''' it rather than to the address currently chosen in the list.
    ''' </summary>
    Private Poll_address As Integer
    Private Factory As Boolean
    ''' <summary>
    ''' Set by the TextChanged handlers so that Write All only sends a C0 or C1 register that has
    ''' been edited since the last read.
    ''' </summary>
    Private C0_touched As Boolean
    Private C1_touched As Boolean

    ''' <summary>
    ''' Moving the caret to the end with an empty selection makes the colour apply only to the newly
    ''' appended text.
    ''' </summary>
    Private Sub LogAppend(ByVal str As String, ByVal c As Color)
        rtb_Log.Select(rtb_Log.TextLength, 0)
        rtb_Log.SelectionColor = c
        rtb_Log.AppendText(str)
        rtb_Log.ScrollToCaret()
    End Sub


    Private Sub Form1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim portsFound As String()
        ' Get a list of serial port names.
        portsFound = SerialPort.GetPortNames

        ' Fixes the culture so that Single values turned into text and formatted in the read
        ' handler use a period as the decimal mark.
        System.Threading.Thread.CurrentThread.CurrentCulture = New System.Globalization.CultureInfo("EN-US")

        If Not File.Exists("C:\factory.txt") Then
            Factory = False
        Else
            Factory = True
        End If

        Dim s As String
        Dim i As Integer = -1
        cmb_Port.Items.Clear()
        ' The first port that is neither COM1 nor COM2 becomes the default; for ports COM1, COM3,
        ' COM4 the index becomes 1, so COM3 is chosen. If every port is COM1 or COM2, Math.Max
        ' falls back to index 0.
        For Each s In portsFound
            cmb_Port.Items.Add(s)
            ' i = -1 means no port has been chosen yet; COM1 and COM2 are passed over.
            If s <> "COM1" And s <> "COM2" And i = -1 Then
                i = cmb_Port.Items.Count - 1
            End If
        Next

        If cmb_Port.Items.Count > 0 Then
            cmb_Port.SelectedIndex = Math.Max(i, 0)
        End If

        cmb_PortBaudrate.SelectedIndex = 3
        cmb_PortParity.SelectedIndex = 0

        ' Fills the list with 1 to 247, the MODBUS unicast address range, so list index 0 is
        ' address 1.
        For i = 1 To 247
            cmb_SlaveAddress.Items.Add(i)
        Next

        cmb_SlaveAddress.SelectedIndex = 0


    End Sub

    Private Sub btn_Open_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_Open.Click
        ' The button caption doubles as the open/closed state, so the two caption strings here
        ' must match the ones set below.
        If btn_Open.Text = "Открыть" Then
            SerialPort1.Encoding = System.Text.Encoding.GetEncoding(1251)
            SerialPort1.PortName = cmb_Port.Text
            SerialPort1.BaudRate = CInt(Me.cmb_PortBaudrate.Text)
            If cmb_PortParity.Text = "EVEN" Then
                SerialPort1.Parity = System.IO.Ports.Parity.Even
            ElseIf cmb_PortParity.Text = "ODD" Then
                SerialPort1.Parity = System.IO.Ports.Parity.Odd
            ElseIf cmb_PortParity.Text = "NONE" Then
                SerialPort1.Parity = System.IO.Ports.Parity.Mark
            End If
            ' If Open throws, the exception is dropped; the IsOpen test then leaves the caption
            ' and controls unchanged.
            Try
                SerialPort1.Open()
            Catch
            End Try
            If SerialPort1.IsOpen Then
                Me.btn_Open.Text = "Закрыть"
                ' Port settings are locked while the port is open, since changing them would not
                ' affect the open connection.
                Me.cmb_Port.Enabled = False
                Me.cmb_PortBaudrate.Enabled = False
                Me.cmb_PortParity.Enabled = False
            End If

        Else
            SerialPort1.Close()
            If SerialPort1.IsOpen = False Then
                Me.btn_Open.Text = "Открыть"
                Me.cmb_Port.Enabled = True
                Me.cmb_PortBaudrate.Enabled = True
                Me.cmb_PortParity.Enabled = True
            End If
        End If

    End Sub

    ''' <summary>
    ''' One byte step of the MODBUS CRC-16 (reflected polynomial &amp;HA001), with integer division
    ''' by 2 used as a right shift. From &amp;HFFFF with byte &amp;H01, crc becomes &amp;HFFFE; its
    ''' low bit is 0, so it shifts to &amp;H7FFF; that has a low bit of 1, so it shifts to
    ''' &amp;H3FFF and XORs to &amp;H9FFE.
    ''' </summary>
    Private Function update_CRC(ByVal crc As Integer, ByVal b As Byte) As Integer
        crc = crc Xor b
        For i As Integer = 0 To 7
            If (crc And 1) <> 0 Then
                crc = crc \ 2 ' Shift right
                crc = crc Xor &HA001
            Else
                crc = crc \ 2 ' Shift right
            End If
        Next
        Return crc
    End Function

    Private Sub Add_Byte(ByVal b As Byte)
        TX_Packet(TX_Index) = b
        TX_Index += 1
        TX_CRC = update_CRC(TX_CRC, b)
    End Sub

    ''' <summary>
    ''' Appends the CRC low byte first and then the high byte, as MODBUS RTU requires. This byte
    ''' order is why a receiver running the CRC over a whole valid frame ends at zero.
    ''' </summary>
    Private Sub Add_CRC()
        TX_Packet(TX_Index) = CType(TX_CRC And &HFF, Byte)
        TX_Index += 1
        TX_Packet(TX_Index) = CType(TX_CRC \ 256, Byte)
        TX_Index += 1
    End Sub

    ''' <summary>
    ''' Sends the float high byte first; GetBytes gives the bytes least significant first on
    ''' little-endian machines, so 1.0 is sent as 3F 80 00 00.
    ''' </summary>
    Private Sub Add_Float(ByVal f As Single)
        Dim b() As Byte
        b = BitConverter.GetBytes(f)
        Add_Byte(b(3))
        Add_Byte(b(2))
        Add_Byte(b(1))
        Add_Byte(b(0))
    End Sub

    ''' <summary>
    ''' Mirror of Add_Float: reverses four big-endian reply bytes starting at index before
    ''' converting them.
    ''' </summary>
    Private Function Get_Float(ByVal index As Integer) As Single
        Dim b(3) As Byte
        b(3) = RX_Packet(index)
        b(2) = RX_Packet(index + 1)
        b(1) = RX_Packet(index + 2)
        b(0) = RX_Packet(index + 3)

        Return BitConverter.ToSingle(b, 0)
    End Function

    Private Function SendCmd() As Boolean
        Dim i As Integer
        Dim success As Boolean
        success = False

        If SerialPort1.IsOpen Then
            SerialPort1.DiscardInBuffer()
            ' Задержка 10ms
            Timer1.Interval = 10
            Timer1.Enabled = True
            While Timer1.Enabled
                System.Windows.Forms.Application.DoEvents()
            End While

            LogAppend("Команда >" + vbCrLf, Color.DarkBlue)
            For i = 0 To TX_Index - 1
                LogAppend(Format(TX_Packet(i), "X2") + " ", Color.DarkBlue)
                ' Breaks the hex dump after every fourth byte.
                If (i And 3) = 3 Then
                    LogAppend(vbCrLf, Color.DarkBlue)
                End If
            Next
            If Not rtb_Log.Text.EndsWith(vbLf) Then
                LogAppend(vbCrLf, Color.DarkBlue)
            End If
            SerialPort1.Write(TX_Packet, 0, TX_Index)

            ' Ждем ответа 1 сек.
            For i = 0 To 19
                If SerialPort1.BytesToRead > 0 Then
                    ' Получили первый байт
                    Exit For
                Else
                    ' Задержка 50ms
                    Timer1.Interval = 50
                    Timer1.Enabled = True
                    While Timer1.Enabled
                        System.Windows.Forms.Application.DoEvents()
                    End While
                End If
            Next

            If i >= 20 Then
                LogAppend("Нет ответа" & vbCrLf, Color.Red)
                Return False
            End If

            RX_Index = 0
            RX_CRC = &HFFFF
            LogAppend("Ответ <" & vbCrLf, Color.DarkGreen)
            ' Keeps reading while bytes are available, pausing 1 ms after each one, so the reply
            ' is taken to end at the first gap with nothing waiting.
            While SerialPort1.BytesToRead > 0
                RX_Packet(RX_Index) = SerialPort1.ReadByte
                ' The CRC runs over the received checksum bytes too, so a correct frame leaves
                ' RX_CRC at zero.
                RX_CRC = update_CRC(RX_CRC, RX_Packet(RX_Index))
                LogAppend(Format(RX_Packet(RX_Index), "X2") + " ", Color.DarkGreen)
                If (RX_Index And 3) = 3 Then
                    LogAppend(vbCrLf, Color.DarkGreen)
                End If

                RX_Index += 1

                ' Задержка 1ms
                Timer1.Interval = 1
                Timer1.Enabled = True
                While Timer1.Enabled
                    System.Windows.Forms.Application.DoEvents()
                End While
            End While
            If Not rtb_Log.Text.EndsWith(vbLf) Then
                LogAppend(vbCrLf, Color.DarkGreen)
            End If

            ' The reply is accepted only if the CRC residue is zero, the address echoes the
            ' request and the function code matches. Masking bit 7 lets a code with its high bit
            ' set still count as matching.
            If RX_CRC <> 0 Then
                LogAppend("Ошибка CRC" & vbCrLf, Color.Red)
            ElseIf RX_Packet(0) <> TX_Packet(0) Then
                LogAppend("Ошибка адреса" + vbCrLf, Color.Red)
            ElseIf (RX_Packet(1) And &H7F) <> TX_Packet(1) Then
                LogAppend("Ошибка команды" + vbCrLf, Color.Red)
            Else
                success = True
            End If

        Else
            LogAppend("Порт закрыт" + vbCrLf, Color.Red)
        End If
        Return success
    End Function

    Private Sub Timer1_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer1.Tick
        Timer1.Enabled = False
    End Sub

    '**********************************************************
    ' Read all
    Private Sub btn_ReadAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_ReadAll.Click
        Dim value As Single
        Dim low As Single
        Dim range As Single

        TX_CRC = &HFFFF
        TX_Index = 0
        ' Function 4 reading 18 registers from address 0; the reply is address, function, byte
        ' count 36, 36 data bytes and two CRC bytes, which is the 41 checked below.
        Add_Byte(Val(cmb_SlaveAddress.Text)) ' Device's Address
        Add_Byte(4) ' Normal command
        Add_Byte(0) ' Address high
        Add_Byte(0) ' Address low
        Add_Byte(0) ' Registers count high
        Add_Byte(18) ' Registers count low
        Add_CRC()

        ' Any other reply length leaves every control and Poll_address as they were.
        If (SendCmd() = True) AndAlso (RX_Index = 41) Then
            Poll_address = Val(cmb_SlaveAddress.Text)
            ' Sensor type
            If RX_Packet(3) < 6 Then
                cmb_Type.SelectedIndex = RX_Packet(3)
            Else
                cmb_Type.Text = ""
            End If


            ' Serial
            txt_Serial.Text = RX_Packet(4) * 65536 + RX_Packet(5) * 256 + RX_Packet(6)

            ' Version
            txt_Version.Text = Format(RX_Packet(7), "0") + "." + Format(RX_Packet(8), "00")

            ' Accuracy class
            If RX_Packet(9) < 29 Then
                cmb_Class.SelectedIndex = RX_Packet(9)
            Else
                cmb_Class.Text = ""
            End If

            ' Units
            If RX_Packet(10) < 6 Then
                cmb_Units.SelectedIndex = RX_Packet(10)
            Else
                cmb_Units.Text = ""
            End If

            ' Lower limit
            low = Get_Float(11)
            txt_LowerLimit.Text = low

            ' Upper limit
            range = Get_Float(15)
            txt_UpperLimit.Text = range

            ' Value
            value = Get_Float(19)
            txt_Value.Text = Format(value, "#0.###")
            ' Position of the value within the limits: low 0, upper 10, value 2.5 gives 25. Equal
            ' limits make the Single division give infinity or NaN rather than throw.
            txt_percents.Text = Format((value - low) * 100.0 / (range - low), "#0.##")

            ' Parity
            If RX_Packet(23) < 3 Then
                cmb_Parity.SelectedIndex = RX_Packet(23)
            Else
                cmb_Parity.Text = ""
            End If

            ' Speed
            If RX_Packet(24) < 8 Then
                cmb_Baudrate.SelectedIndex = RX_Packet(24)
            Else
                cmb_Baudrate.Text = ""
            End If

            ' Transfer function
            If RX_Packet(25) < 3 Then
                cmb_Transfer.SelectedIndex = RX_Packet(25)
            Else
                cmb_Transfer.Text = ""
            End If

            ' Damping
            Select Case RX_Packet(26)
                Case 0
                    cmb_Damping.SelectedIndex = 0
                Case 1
                    cmb_Damping.SelectedIndex = 0
                Case 2
                    cmb_Damping.SelectedIndex = 1
                Case 3 To 5
                    cmb_Damping.SelectedIndex = 2
                Case 6 To 10
                    cmb_Damping.SelectedIndex = 3
                Case 11 To 20
                    cmb_Damping.SelectedIndex = 4
                Case 21 To 50
                    cmb_Damping.SelectedIndex = 5
                Case 51 To 100
                    cmb_Damping.SelectedIndex = 6
                Case 101 To 200
                    cmb_Damping.SelectedIndex = 7
                Case 201 To 255
                    cmb_Damping.SelectedIndex = 8
            End Select

            ' ZMD regs
            txt_C0.Text = Format(RX_Packet(35) * 256 + RX_Packet(36), "X4")
            txt_C1.Text = Format(RX_Packet(37) * 256 + RX_Packet(38), "X4")
            C0_touched = False
            C1_touched = False
        End If


    End Sub

    '****************************************************************
    ' Write All
    Private Sub btn_WriteAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_WriteAll.Click
        Dim value As Integer
        If C0_touched Then
            ' Коэффициенты пересчета - "ZMD регистры C0"
            value = Val("&H" + txt_C0.Text + "&") ' "&" reads it as Long: 8000 to FFFF stay positive
            ' Only 16-bit values are sent, high byte first, under function &H47 with subcommand 16
            ' for C0 and 17 for C1.
            If value >= 0 And value < 65536 Then
                TX_CRC = &HFFFF
                TX_Index = 0
                Add_Byte(Poll_address)           ' Device's Address
                Add_Byte(&H47)                   ' Official command
                Add_Byte(0)                      ' Subcommand High
                Add_Byte(16)                     ' Subcommand Low
                Add_Byte(value \ 256)            ' data ZMD Register C0 high
                Add_Byte(value And &HFF)         ' data ZMD Register C0 low
                Add_CRC()
                ' A failed or wrong-length reply to either register write stops the whole handler,
                ' and the main settings frame is then not sent.
                If SendCmd() = False Then
                    Exit Sub
                End If
                If RX_Index <> 8 Then
                    Exit Sub
                End If
            Else
                LogAppend("С0 некорректен" & vbCrLf, Color.Red)
            End If
        End If

        If C1_touched Then
            ' Коэффициенты пересчета - "ZMD регистры C1"
            value = Val("&H" + txt_C1.Text + "&")
            If value >= 0 And value < 65536 Then
                TX_CRC = &HFFFF
                TX_Index = 0
                Add_Byte(Poll_address)  ' Device's Address
                Add_Byte(&H47)          ' Official command
                Add_Byte(0)             ' Subcommand High
                Add_Byte(17)            ' Subcommand Low
                Add_Byte(value \ 256)            ' data ZMD Register C1 high
                Add_Byte(value And &HFF)         ' data ZMD Register C1 low
                Add_CRC()
                If SendCmd() = False Then
                    Exit Sub
                End If
                If RX_Index <> 8 Then
                    Exit Sub
                End If
            Else
                LogAppend("С1 некорректен" & vbCrLf, Color.Red)
            End If

        End If

        ' Before a read, or after one that returned an unknown code, a list has no choice to send.
        If cmb_Type.SelectedIndex < 0 Or cmb_Class.SelectedIndex < 0 Or cmb_Units.SelectedIndex < 0 Or cmb_Parity.SelectedIndex < 0 Or
                cmb_Baudrate.SelectedIndex < 0 Or cmb_Transfer.SelectedIndex < 0 Or cmb_Damping.SelectedIndex < 0 Then
            LogAppend("Не выбраны настройки датчика" & vbCrLf, Color.Red)
            Exit Sub
        End If

        ' Function &H46 frame; the 26 after the address bytes matches the payload added below: 1
        ' type, 3 serial, 2 version, 1 class, 1 units, 8 limits, 4 zero bytes, 3 port and transfer
        ' settings, 1 damping, 1 zero and 1 new address.
        TX_CRC = &HFFFF
        TX_Index = 0
        Add_Byte(Poll_address)  ' Device's Address
        Add_Byte(&H46)          ' Command
        Add_Byte(0)             ' - Address
        Add_Byte(0)             ' |
        Add_Byte(0)             ' |
        Add_Byte(13)            ' |
        Add_Byte(26)            ' - Number of bytes

        ' type
        Add_Byte(cmb_Type.SelectedIndex)

        ' serial
        value = Val(txt_Serial.Text)
        ' Keeps only the low 24 bits, the width the read handler decodes, so 66051 is sent as 01
        ' 02 03.
        value = value And &HFFFFFF
        Add_Byte(value \ 65536)
        Add_Byte((value \ 256) And &HFF)
        Add_Byte(value And &HFF)

        ' version
        Add_Byte(1)
        Add_Byte(1)


        ' class
        Add_Byte(cmb_Class.SelectedIndex)

        ' units
        Add_Byte(cmb_Units.SelectedIndex)

        ' lower / upper
        Add_Float(Val(txt_LowerLimit.Text))
        Add_Float(Val(txt_UpperLimit.Text))

        ' dummy
        Add_Byte(0)
        Add_Byte(0)
        Add_Byte(0)
        Add_Byte(0)

        ' Parity
        Add_Byte(cmb_Parity.SelectedIndex)

        ' Speed
        Add_Byte(cmb_Baudrate.SelectedIndex)

        ' Transfer
        Add_Byte(cmb_Transfer.SelectedIndex)

        ' Damping
        Select Case cmb_Damping.SelectedIndex
            Case 0
                Add_Byte(1)
            Case 1
                Add_Byte(2)
            Case 2
                Add_Byte(3)
            Case 3
                Add_Byte(6)
            Case 4
                Add_Byte(11)
            Case 5
                Add_Byte(21)
            Case 6
                Add_Byte(51)
            Case 7
                Add_Byte(101)
            Case 8
                Add_Byte(201)
        End Select

        Add_Byte(0)

        ' Slave Address
        Add_Byte(Val(cmb_SlaveAddress.Text))

        Add_CRC()

        If (SendCmd() = True) AndAlso (RX_Index = 8) Then
            Poll_address = Val(cmb_SlaveAddress.Text)
        End If


    End Sub

    Private Sub txt_C0_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txt_C0.TextChanged
        C0_touched = True
    End Sub

    Private Sub txt_C1_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txt_C1.TextChanged
        C1_touched = True
    End Sub

    ''' <summary>
    ''' Mirrors the chosen unit's text into a label.
    ''' </summary>
    Private Sub cmb_Units_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmb_Units.SelectedIndexChanged
        lbl_Units.Text = cmb_Units.Text
    End Sub

    Private Sub btn_ClearLog_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_ClearLog.Click
        rtb_Log.Text = ""
    End Sub
End Class
End Namespace
