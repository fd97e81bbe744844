Namespace MODBUS_config
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Form1
    Inherits System.Windows.Forms.Form

    'Форма переопределяет dispose для очистки списка компонентов.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Является обязательной для конструктора форм Windows Forms
    Private components As System.ComponentModel.IContainer

    'Примечание: следующая процедура является обязательной для конструктора форм Windows Forms
    'Для ее изменения используйте конструктор форм Windows Form.  
    'Не изменяйте ее в редакторе исходного кода.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.cmb_Port = New System.Windows.Forms.ComboBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.cmb_PortBaudrate = New System.Windows.Forms.ComboBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.cmb_PortParity = New System.Windows.Forms.ComboBox()
        Me.btn_Open = New System.Windows.Forms.Button()
        Me.SerialPort1 = New System.IO.Ports.SerialPort(Me.components)
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.btn_ReadAll = New System.Windows.Forms.Button()
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.cmb_SlaveAddress = New System.Windows.Forms.ComboBox()
        Me.cmb_Baudrate = New System.Windows.Forms.ComboBox()
        Me.cmb_Parity = New System.Windows.Forms.ComboBox()
        Me.cmb_Transfer = New System.Windows.Forms.ComboBox()
        Me.cmb_Damping = New System.Windows.Forms.ComboBox()
        Me.txt_Value = New System.Windows.Forms.TextBox()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.Label20 = New System.Windows.Forms.Label()
        Me.Label21 = New System.Windows.Forms.Label()
        Me.lbl_Units = New System.Windows.Forms.Label()
        Me.txt_percents = New System.Windows.Forms.TextBox()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.Label15 = New System.Windows.Forms.Label()
        Me.Label16 = New System.Windows.Forms.Label()
        Me.cmb_Type = New System.Windows.Forms.ComboBox()
        Me.cmb_Class = New System.Windows.Forms.ComboBox()
        Me.cmb_Units = New System.Windows.Forms.ComboBox()
        Me.txt_LowerLimit = New System.Windows.Forms.TextBox()
        Me.txt_UpperLimit = New System.Windows.Forms.TextBox()
        Me.txt_Version = New System.Windows.Forms.TextBox()
        Me.txt_Serial = New System.Windows.Forms.TextBox()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.Label17 = New System.Windows.Forms.Label()
        Me.btn_WriteAll = New System.Windows.Forms.Button()
        Me.GroupBox4 = New System.Windows.Forms.GroupBox()
        Me.txt_C1 = New System.Windows.Forms.TextBox()
        Me.Label19 = New System.Windows.Forms.Label()
        Me.txt_C0 = New System.Windows.Forms.TextBox()
        Me.Label18 = New System.Windows.Forms.Label()
        Me.rtb_Log = New System.Windows.Forms.RichTextBox()
        Me.btn_ClearLog = New System.Windows.Forms.Button()
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.GroupBox4.SuspendLayout()
        Me.SuspendLayout()
        '
        'cmb_Port
        '
        Me.cmb_Port.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmb_Port.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
        Me.cmb_Port.FormattingEnabled = True
        Me.cmb_Port.Location = New System.Drawing.Point(152, 33)
        Me.cmb_Port.Name = "cmb_Port"
        Me.cmb_Port.Size = New System.Drawing.Size(98, 24)
        Me.cmb_Port.TabIndex = 0
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
        Me.Label1.Location = New System.Drawing.Point(57, 36)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(89, 16)
        Me.Label1.TabIndex = 1
        Me.Label1.Text = "COM-порт :"
        '
        'cmb_PortBaudrate
        '
        Me.cmb_PortBaudrate.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmb_PortBaudrate.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
        Me.cmb_PortBaudrate.FormattingEnabled = True
        Me.cmb_PortBaudrate.Items.AddRange(New Object() {"1200", "2400", "4800", "9600", "19200", "38400", "57600", "115200"})
        Me.cmb_PortBaudrate.Location = New System.Drawing.Point(152, 63)
        Me.cmb_PortBaudrate.Name = "cmb_PortBaudrate"
        Me.cmb_PortBaudrate.Size = New System.Drawing.Size(98, 24)
        Me.cmb_PortBaudrate.TabIndex = 2
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
        Me.Label2.Location = New System.Drawing.Point(61, 66)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(85, 16)
        Me.Label2.TabIndex = 3
        Me.Label2.Text = "Скорость :"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
        Me.Label3.Location = New System.Drawing.Point(61, 96)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(85, 16)
        Me.Label3.TabIndex = 4
        Me.Label3.Text = "Четность :"
        '
        'cmb_PortParity
        '
        Me.cmb_PortParity.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmb_PortParity.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
        Me.cmb_PortParity.FormattingEnabled = True
        Me.cmb_PortParity.Items.AddRange(New Object() {"EVEN", "ODD", "NONE"})
        Me.cmb_PortParity.Location = New System.Drawing.Point(152, 93)
        Me.cmb_PortParity.Name = "cmb_PortParity"
        Me.cmb_PortParity.Size = New System.Drawing.Size(98, 24)
        Me.cmb_PortParity.TabIndex = 5
        '
        'btn_Open
        '
        Me.btn_Open.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
        Me.btn_Open.Location = New System.Drawing.Point(90, 136)
        Me.btn_Open.Name = "btn_Open"
        Me.btn_Open.Size = New System.Drawing.Size(127, 32)
        Me.btn_Open.TabIndex = 6
        Me.btn_Open.Text = "Открыть"
        Me.btn_Open.UseVisualStyleBackColor = True
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.cmb_Port)
        Me.GroupBox1.Controls.Add(Me.btn_Open)
        Me.GroupBox1.Controls.Add(Me.Label1)
        Me.GroupBox1.Controls.Add(Me.cmb_PortParity)
        Me.GroupBox1.Controls.Add(Me.cmb_PortBaudrate)
        Me.GroupBox1.Controls.Add(Me.Label3)
        Me.GroupBox1.Controls.Add(Me.Label2)
        Me.GroupBox1.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.GroupBox1.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Italic, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
        Me.GroupBox1.Location = New System.Drawing.Point(12, 9)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(308, 184)
        Me.GroupBox1.TabIndex = 7
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Настройки порта"
        '
        'btn_ReadAll
        '
        Me.btn_ReadAll.Location = New System.Drawing.Point(352, 398)
        Me.btn_ReadAll.Name = "btn_ReadAll"
        Me.btn_ReadAll.Size = New System.Drawing.Size(100, 62)
        Me.btn_ReadAll.TabIndex = 8
        Me.btn_ReadAll.Text = "Прочитать все"
        Me.btn_ReadAll.UseVisualStyleBackColor = True
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
        Me.Label4.Location = New System.Drawing.Point(57, 38)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(115, 16)
        Me.Label4.TabIndex = 9
        Me.Label4.Text = "Адрес в шине :"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
        Me.Label5.Location = New System.Drawing.Point(28, 79)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(144, 16)
        Me.Label5.TabIndex = 10
        Me.Label5.Text = "Скорость обмена :"
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
        Me.Label6.Location = New System.Drawing.Point(87, 109)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(85, 16)
        Me.Label6.TabIndex = 11
        Me.Label6.Text = "Четность :"
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
        Me.Label7.Location = New System.Drawing.Point(28, 147)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(144, 16)
        Me.Label7.TabIndex = 12
        Me.Label7.Text = "Преобразование :"
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
        Me.Label8.Location = New System.Drawing.Point(34, 177)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(138, 16)
        Me.Label8.TabIndex = 13
        Me.Label8.Text = "Демпфирование :"
        '
        'cmb_SlaveAddress
        '
        Me.cmb_SlaveAddress.BackColor = System.Drawing.SystemColors.Window
        Me.cmb_SlaveAddress.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmb_SlaveAddress.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
        Me.cmb_SlaveAddress.ForeColor = System.Drawing.SystemColors.WindowText
        Me.cmb_SlaveAddress.FormattingEnabled = True
        Me.cmb_SlaveAddress.Location = New System.Drawing.Point(178, 35)
        Me.cmb_SlaveAddress.Name = "cmb_SlaveAddress"
        Me.cmb_SlaveAddress.Size = New System.Drawing.Size(91, 24)
        Me.cmb_SlaveAddress.TabIndex = 14
        '
        'cmb_Baudrate
        '
        Me.cmb_Baudrate.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmb_Baudrate.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
        Me.cmb_Baudrate.FormattingEnabled = True
        Me.cmb_Baudrate.Items.AddRange(New Object() {"1200", "2400", "4800", "9600", "19200", "38400", "57600", "115200"})
        Me.cmb_Baudrate.Location = New System.Drawing.Point(178, 76)
        Me.cmb_Baudrate.Name = "cmb_Baudrate"
        Me.cmb_Baudrate.Size = New System.Drawing.Size(91, 24)
        Me.cmb_Baudrate.TabIndex = 15
        '
        'cmb_Parity
        '
        Me.cmb_Parity.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmb_Parity.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
        Me.cmb_Parity.FormattingEnabled = True
        Me.cmb_Parity.Items.AddRange(New Object() {"EVEN", "ODD", "NONE"})
        Me.cmb_Parity.Location = New System.Drawing.Point(178, 106)
        Me.cmb_Parity.Name = "cmb_Parity"
        Me.cmb_Parity.Size = New System.Drawing.Size(91, 24)
        Me.cmb_Parity.TabIndex = 16
        '
        'cmb_Transfer
        '
        Me.cmb_Transfer.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmb_Transfer.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
        Me.cmb_Transfer.FormattingEnabled = True
        Me.cmb_Transfer.Items.AddRange(New Object() {"Линейное", "Квадрат", "Корень"})
        Me.cmb_Transfer.Location = New System.Drawing.Point(178, 144)
        Me.cmb_Transfer.Name = "cmb_Transfer"
        Me.cmb_Transfer.Size = New System.Drawing.Size(91, 24)
        Me.cmb_Transfer.TabIndex = 17
        '
        'cmb_Damping
        '
        Me.cmb_Damping.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmb_Damping.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
        Me.cmb_Damping.FormattingEnabled = True
        Me.cmb_Damping.Items.AddRange(New Object() {"0", "0,1 сек.", "0,2 сек.", "0,5 сек.", "1 сек.", "2 сек.", "5 сек.", "10 сек.", "20 сек."})
        Me.cmb_Damping.Location = New System.Drawing.Point(178, 174)
        Me.cmb_Damping.Name = "cmb_Damping"
        Me.cmb_Damping.Size = New System.Drawing.Size(91, 24)
        Me.cmb_Damping.TabIndex = 18
        '
        'txt_Value
        '
        Me.txt_Value.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
        Me.txt_Value.Location = New System.Drawing.Point(136, 219)
        Me.txt_Value.Name = "txt_Value"
        Me.txt_Value.Size = New System.Drawing.Size(91, 22)
        Me.txt_Value.TabIndex = 19
        Me.txt_Value.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
        Me.Label9.Location = New System.Drawing.Point(28, 222)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(72, 16)
        Me.Label9.TabIndex = 20
        Me.Label9.Text = "Текущее"
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.Label20)
        Me.GroupBox2.Controls.Add(Me.txt_Value)
        Me.GroupBox2.Controls.Add(Me.Label21)
        Me.GroupBox2.Controls.Add(Me.lbl_Units)
        Me.GroupBox2.Controls.Add(Me.txt_percents)
        Me.GroupBox2.Controls.Add(Me.cmb_Damping)
        Me.GroupBox2.Controls.Add(Me.Label9)
        Me.GroupBox2.Controls.Add(Me.Label4)
        Me.GroupBox2.Controls.Add(Me.Label5)
        Me.GroupBox2.Controls.Add(Me.Label6)
        Me.GroupBox2.Controls.Add(Me.cmb_Transfer)
        Me.GroupBox2.Controls.Add(Me.Label7)
        Me.GroupBox2.Controls.Add(Me.cmb_Parity)
        Me.GroupBox2.Controls.Add(Me.Label8)
        Me.GroupBox2.Controls.Add(Me.cmb_Baudrate)
        Me.GroupBox2.Controls.Add(Me.cmb_SlaveAddress)
        Me.GroupBox2.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Italic, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
        Me.GroupBox2.Location = New System.Drawing.Point(12, 199)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(308, 291)
        Me.GroupBox2.TabIndex = 21
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Основные настройки датчика"
        '
        'Label20
        '
        Me.Label20.AutoSize = True
        Me.Label20.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
        Me.Label20.Location = New System.Drawing.Point(28, 238)
        Me.Label20.Name = "Label20"
        Me.Label20.Size = New System.Drawing.Size(88, 16)
        Me.Label20.TabIndex = 24
        Me.Label20.Text = "значение :"
        '
        'Label21
        '
        Me.Label21.AutoSize = True
        Me.Label21.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
        Me.Label21.Location = New System.Drawing.Point(229, 250)
        Me.Label21.Name = "Label21"
        Me.Label21.Size = New System.Drawing.Size(21, 16)
        Me.Label21.TabIndex = 23
        Me.Label21.Text = "%"
        '
        'lbl_Units
        '
        Me.lbl_Units.AutoSize = True
        Me.lbl_Units.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
        Me.lbl_Units.Location = New System.Drawing.Point(229, 222)
        Me.lbl_Units.Name = "lbl_Units"
        Me.lbl_Units.Size = New System.Drawing.Size(12, 16)
        Me.lbl_Units.TabIndex = 22
        Me.lbl_Units.Text = " "
        '
        'txt_percents
        '
        Me.txt_percents.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
        Me.txt_percents.Location = New System.Drawing.Point(136, 247)
        Me.txt_percents.Name = "txt_percents"
        Me.txt_percents.Size = New System.Drawing.Size(91, 22)
        Me.txt_percents.TabIndex = 21
        Me.txt_percents.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
        Me.Label10.Location = New System.Drawing.Point(66, 29)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(109, 16)
        Me.Label10.TabIndex = 22
        Me.Label10.Text = "Тип датчика :"
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
        Me.Label11.Location = New System.Drawing.Point(35, 59)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(140, 16)
        Me.Label11.TabIndex = 23
        Me.Label11.Text = "Серийный номер :"
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
        Me.Label12.Location = New System.Drawing.Point(106, 87)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(69, 16)
        Me.Label12.TabIndex = 24
        Me.Label12.Text = "Версия :"
        '
        'Label13
        '
        Me.Label13.AutoSize = True
        Me.Label13.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
        Me.Label13.Location = New System.Drawing.Point(43, 125)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(132, 16)
        Me.Label13.TabIndex = 25
        Me.Label13.Text = "Класс точности :"
        '
        'Label14
        '
        Me.Label14.AutoSize = True
        Me.Label14.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
        Me.Label14.Location = New System.Drawing.Point(7, 167)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(168, 16)
        Me.Label14.TabIndex = 26
        Me.Label14.Text = "Единицы измерения :"
        '
        'Label15
        '
        Me.Label15.AutoSize = True
        Me.Label15.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
        Me.Label15.Location = New System.Drawing.Point(44, 197)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(131, 16)
        Me.Label15.TabIndex = 27
        Me.Label15.Text = "Нижний предел :"
        '
        'Label16
        '
        Me.Label16.AutoSize = True
        Me.Label16.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
        Me.Label16.Location = New System.Drawing.Point(39, 225)
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New System.Drawing.Size(136, 16)
        Me.Label16.TabIndex = 28
        Me.Label16.Text = "Верхний предел :"
        '
        'cmb_Type
        '
        Me.cmb_Type.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmb_Type.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
        Me.cmb_Type.FormattingEnabled = True
        Me.cmb_Type.Items.AddRange(New Object() {"ДИ", "ДА", "ДР", "ДД", "ДИВ", "ДИГ"})
        Me.cmb_Type.Location = New System.Drawing.Point(181, 26)
        Me.cmb_Type.Name = "cmb_Type"
        Me.cmb_Type.Size = New System.Drawing.Size(91, 24)
        Me.cmb_Type.TabIndex = 29
        '
        'cmb_Class
        '
        Me.cmb_Class.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmb_Class.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
        Me.cmb_Class.FormattingEnabled = True
        Me.cmb_Class.Items.AddRange(New Object() {"5", "4", "3", "2.5", "2", "1.5", "1", "0.9", "0.8", "0.7", "0.6", "0.5", "0.4", "0.3", "0.25", "0.2", "0.15", "0.1", "0.09", "0.08", "0.07", "0.06", "0.05", "0.04", "0.03", "0.025", "0.02", "0.015", "0.01"})
        Me.cmb_Class.Location = New System.Drawing.Point(181, 122)
        Me.cmb_Class.Name = "cmb_Class"
        Me.cmb_Class.Size = New System.Drawing.Size(91, 24)
        Me.cmb_Class.TabIndex = 30
        '
        'cmb_Units
        '
        Me.cmb_Units.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmb_Units.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
        Me.cmb_Units.FormattingEnabled = True
        Me.cmb_Units.Items.AddRange(New Object() {"Па", "кПа", "МПа", "кгс/кв.см", "ммHg", "мH2O"})
        Me.cmb_Units.Location = New System.Drawing.Point(181, 164)
        Me.cmb_Units.Name = "cmb_Units"
        Me.cmb_Units.Size = New System.Drawing.Size(91, 24)
        Me.cmb_Units.TabIndex = 31
        '
        'txt_LowerLimit
        '
        Me.txt_LowerLimit.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
        Me.txt_LowerLimit.Location = New System.Drawing.Point(181, 194)
        Me.txt_LowerLimit.Name = "txt_LowerLimit"
        Me.txt_LowerLimit.Size = New System.Drawing.Size(91, 22)
        Me.txt_LowerLimit.TabIndex = 32
        '
        'txt_UpperLimit
        '
        Me.txt_UpperLimit.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
        Me.txt_UpperLimit.Location = New System.Drawing.Point(181, 222)
        Me.txt_UpperLimit.Name = "txt_UpperLimit"
        Me.txt_UpperLimit.Size = New System.Drawing.Size(91, 22)
        Me.txt_UpperLimit.TabIndex = 33
        '
        'txt_Version
        '
        Me.txt_Version.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
        Me.txt_Version.Location = New System.Drawing.Point(181, 84)
        Me.txt_Version.Name = "txt_Version"
        Me.txt_Version.Size = New System.Drawing.Size(91, 22)
        Me.txt_Version.TabIndex = 34
        '
        'txt_Serial
        '
        Me.txt_Serial.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
        Me.txt_Serial.Location = New System.Drawing.Point(181, 56)
        Me.txt_Serial.Name = "txt_Serial"
        Me.txt_Serial.Size = New System.Drawing.Size(91, 22)
        Me.txt_Serial.TabIndex = 35
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.Label15)
        Me.GroupBox3.Controls.Add(Me.txt_Serial)
        Me.GroupBox3.Controls.Add(Me.Label10)
        Me.GroupBox3.Controls.Add(Me.txt_Version)
        Me.GroupBox3.Controls.Add(Me.Label11)
        Me.GroupBox3.Controls.Add(Me.txt_UpperLimit)
        Me.GroupBox3.Controls.Add(Me.Label12)
        Me.GroupBox3.Controls.Add(Me.txt_LowerLimit)
        Me.GroupBox3.Controls.Add(Me.Label13)
        Me.GroupBox3.Controls.Add(Me.cmb_Units)
        Me.GroupBox3.Controls.Add(Me.Label14)
        Me.GroupBox3.Controls.Add(Me.cmb_Class)
        Me.GroupBox3.Controls.Add(Me.Label16)
        Me.GroupBox3.Controls.Add(Me.cmb_Type)
        Me.GroupBox3.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Italic, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
        Me.GroupBox3.Location = New System.Drawing.Point(326, 9)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(290, 269)
        Me.GroupBox3.TabIndex = 36
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "Заводские установки"
        '
        'Label17
        '
        Me.Label17.AutoSize = True
        Me.Label17.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Italic, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
        Me.Label17.Location = New System.Drawing.Point(622, 9)
        Me.Label17.Name = "Label17"
        Me.Label17.Size = New System.Drawing.Size(130, 16)
        Me.Label17.TabIndex = 38
        Me.Label17.Text = "Протокол обмена :"
        '
        'btn_WriteAll
        '
        Me.btn_WriteAll.Location = New System.Drawing.Point(488, 398)
        Me.btn_WriteAll.Name = "btn_WriteAll"
        Me.btn_WriteAll.Size = New System.Drawing.Size(100, 62)
        Me.btn_WriteAll.TabIndex = 39
        Me.btn_WriteAll.Text = "Записать все"
        Me.btn_WriteAll.UseVisualStyleBackColor = True
        '
        'GroupBox4
        '
        Me.GroupBox4.Controls.Add(Me.txt_C1)
        Me.GroupBox4.Controls.Add(Me.Label19)
        Me.GroupBox4.Controls.Add(Me.txt_C0)
        Me.GroupBox4.Controls.Add(Me.Label18)
        Me.GroupBox4.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Italic, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
        Me.GroupBox4.Location = New System.Drawing.Point(326, 284)
        Me.GroupBox4.Name = "GroupBox4"
        Me.GroupBox4.Size = New System.Drawing.Size(290, 78)
        Me.GroupBox4.TabIndex = 40
        Me.GroupBox4.TabStop = False
        Me.GroupBox4.Text = "Регистры ZMD"
        '
        'txt_C1
        '
        Me.txt_C1.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
        Me.txt_C1.Location = New System.Drawing.Point(199, 32)
        Me.txt_C1.Name = "txt_C1"
        Me.txt_C1.Size = New System.Drawing.Size(71, 22)
        Me.txt_C1.TabIndex = 36
        '
        'Label19
        '
        Me.Label19.AutoSize = True
        Me.Label19.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
        Me.Label19.Location = New System.Drawing.Point(159, 35)
        Me.Label19.Name = "Label19"
        Me.Label19.Size = New System.Drawing.Size(34, 16)
        Me.Label19.TabIndex = 35
        Me.Label19.Text = "C1 :"
        '
        'txt_C0
        '
        Me.txt_C0.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
        Me.txt_C0.Location = New System.Drawing.Point(65, 32)
        Me.txt_C0.Name = "txt_C0"
        Me.txt_C0.Size = New System.Drawing.Size(71, 22)
        Me.txt_C0.TabIndex = 34
        '
        'Label18
        '
        Me.Label18.AutoSize = True
        Me.Label18.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
        Me.Label18.Location = New System.Drawing.Point(25, 35)
        Me.Label18.Name = "Label18"
        Me.Label18.Size = New System.Drawing.Size(34, 16)
        Me.Label18.TabIndex = 28
        Me.Label18.Text = "C0 :"
        '
        'rtb_Log
        '
        Me.rtb_Log.Font = New System.Drawing.Font("Courier New", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
        Me.rtb_Log.Location = New System.Drawing.Point(625, 28)
        Me.rtb_Log.Name = "rtb_Log"
        Me.rtb_Log.Size = New System.Drawing.Size(147, 421)
        Me.rtb_Log.TabIndex = 41
        Me.rtb_Log.Text = ""
        '
        'btn_ClearLog
        '
        Me.btn_ClearLog.Location = New System.Drawing.Point(625, 455)
        Me.btn_ClearLog.Name = "btn_ClearLog"
        Me.btn_ClearLog.Size = New System.Drawing.Size(146, 35)
        Me.btn_ClearLog.TabIndex = 42
        Me.btn_ClearLog.Text = "Очистить"
        Me.btn_ClearLog.UseVisualStyleBackColor = True
        '
        'Form1
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(9.0!, 16.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(784, 502)
        Me.Controls.Add(Me.btn_ClearLog)
        Me.Controls.Add(Me.rtb_Log)
        Me.Controls.Add(Me.GroupBox4)
        Me.Controls.Add(Me.btn_WriteAll)
        Me.Controls.Add(Me.Label17)
        Me.Controls.Add(Me.GroupBox3)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.btn_ReadAll)
        Me.Controls.Add(Me.GroupBox1)
        Me.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Margin = New System.Windows.Forms.Padding(4)
        Me.Name = "Form1"
        Me.Text = "Настройка датчика MODBUS"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        Me.GroupBox4.ResumeLayout(False)
        Me.GroupBox4.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents cmb_Port As System.Windows.Forms.ComboBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents cmb_PortBaudrate As System.Windows.Forms.ComboBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents cmb_PortParity As System.Windows.Forms.ComboBox
    Friend WithEvents btn_Open As System.Windows.Forms.Button
    Friend WithEvents SerialPort1 As System.IO.Ports.SerialPort
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents btn_ReadAll As System.Windows.Forms.Button
    Friend WithEvents Timer1 As System.Windows.Forms.Timer
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents cmb_SlaveAddress As System.Windows.Forms.ComboBox
    Friend WithEvents cmb_Baudrate As System.Windows.Forms.ComboBox
    Friend WithEvents cmb_Parity As System.Windows.Forms.ComboBox
    Friend WithEvents cmb_Transfer As System.Windows.Forms.ComboBox
    Friend WithEvents cmb_Damping As System.Windows.Forms.ComboBox
    Friend WithEvents txt_Value As System.Windows.Forms.TextBox
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents Label14 As System.Windows.Forms.Label
    Friend WithEvents Label15 As System.Windows.Forms.Label
    Friend WithEvents Label16 As System.Windows.Forms.Label
    Friend WithEvents cmb_Type As System.Windows.Forms.ComboBox
    Friend WithEvents cmb_Class As System.Windows.Forms.ComboBox
    Friend WithEvents cmb_Units As System.Windows.Forms.ComboBox
    Friend WithEvents txt_LowerLimit As System.Windows.Forms.TextBox
    Friend WithEvents txt_UpperLimit As System.Windows.Forms.TextBox
    Friend WithEvents txt_Version As System.Windows.Forms.TextBox
    Friend WithEvents txt_Serial As System.Windows.Forms.TextBox
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents Label17 As System.Windows.Forms.Label
    Friend WithEvents btn_WriteAll As System.Windows.Forms.Button
    Friend WithEvents GroupBox4 As System.Windows.Forms.GroupBox
    Friend WithEvents txt_C1 As System.Windows.Forms.TextBox
    Friend WithEvents Label19 As System.Windows.Forms.Label
    Friend WithEvents txt_C0 As System.Windows.Forms.TextBox
    Friend WithEvents Label18 As System.Windows.Forms.Label
    Friend WithEvents rtb_Log As System.Windows.Forms.RichTextBox
    Friend WithEvents Label21 As System.Windows.Forms.Label
    Friend WithEvents lbl_Units As System.Windows.Forms.Label
    Friend WithEvents txt_percents As System.Windows.Forms.TextBox
    Friend WithEvents Label20 As System.Windows.Forms.Label
    Friend WithEvents btn_ClearLog As System.Windows.Forms.Button

End Class
End Namespace
