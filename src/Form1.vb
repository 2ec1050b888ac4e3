' Builds a list of Modbus polling commands, maps each command to PDO slots, saves and loads the
' list as INI files, sends it to a device over a serial console as a text script, and writes an
' ESI XML description from an embedded template. The property grid holds one pending entry. Cell
' edits are clamped, UpdateModbusCMDTable rebuilds sModCMDInfo(iCMDIndex) from the grid, and Add
' commits that entry, adds its tree nodes and advances the counters. iCMDIndex, iTXPDOIndex,
' iRXPDOIndex, iCMDDelayIndex and the child order of the tree are shared by Add, import, export,
' undo, download and ESI generation. SoftwareInit resets all of them.
Imports System.ComponentModel
Imports System.Xml
Public Class Form1

#Region "CONSTANT DEFINE"
    Const MAX_MSG_LEN As Integer = 1000
    ''' <summary>
    ''' Default pause in milliseconds after each console write. u16ConsoleDelayMs starts at this
    ''' value, and tbxCOMDelay replaces it as the user types.
    ''' </summary>
    Const COMDELAYMS As Integer = 200

    Dim u16ConsoleDelayMs As Integer = COMDELAYMS
    ''' <summary>
    ''' Equals the number of entries in sModbusFunStr and in the function combo.
    ''' </summary>
    Const MODBUS_FCNUM As Byte = 8

    ''' <summary>
    ''' These values are positions in sModbusFunStr and in the function combo, not Modbus function
    ''' codes. UpdateModbusCMDTable turns the position into the code byte, so MODBUS_FC15 (6)
    ''' becomes &amp;HF and MODBUS_FC16 (7) becomes &amp;H10. Loops run from 0 to MODBUS_FC16
    ''' because it is the last position.
    ''' </summary>
    Const MODBUS_FC01 As Byte = 0                   ' Read Coil Status (0x)[DO]
    Const MODBUS_FC02 As Byte = 1                   ' Read Input Status (1x)[DI]
    Const MODBUS_FC03 As Byte = 2                   ' Read Holding Registers (4x)[AO]
    Const MODBUS_FC04 As Byte = 3                   ' Read Input Registers (3x)[AI]
    Const MODBUS_FC05 As Byte = 4                   ' Force Single Coil[DO]
    Const MODBUS_FC06 As Byte = 5                   ' Preset Single Register [AO]
    Const MODBUS_FC15 As Byte = 6                   ' Force Multiple Coils [DO]
    Const MODBUS_FC16 As Byte = 7                   ' Preset Multiple Registers [AO]

    ''' <summary>
    ''' Column 0 of dvgProperty holds the label of each property and column 1 its editable value.
    ''' The key filter reacts only to edits in column 1.
    ''' </summary>
    Const COLINDEX_NAME As Byte = 0
    Const COLINDEX_VALUE As Byte = 1

    ''' <summary>
    ''' Grid row of each property. SoftwareInit creates the rows in this order.
    ''' </summary>
    Const ROWINDEX_MODBUS_NETID As Byte = 0
    Const ROWINDEX_MODBUS_FUNNO As Byte = 1
    Const ROWINDEX_MODBUS_ADDR As Byte = 2
    Const ROWINDEX_MODBUS_LEN As Byte = 3
    Const ROWINDEX_MODBUS_DATATYPE As Byte = 4
    Const ROWINDEX_MODBUS_DATADIR As Byte = 5
    Const ROWINDEX_ECAT_PDOADDR As Byte = 6
    Const ROWINDEX_ECAT_UPDATEMODE As Byte = 7
    Const ROWINDEX_ECAT_CMDX As Byte = 8
    Const ROWINDEX_MODBUS_COMMANSTR As Byte = 9
    Const ROWINDEX_MODBUS_DELAY As Byte = 10

    ''' <summary>
    ''' Number of entries in sCMDXTypeStr. UpdateModbusCMDTable uses it as the loop bound when it
    ''' looks up the selected behavior.
    ''' </summary>
    Const CMD_TYPENUM As Byte = 9

    ''' <summary>
    ''' Child positions under the root tree node. SoftwareInit adds the TxPDO group first and the
    ''' RxPDO group second, matching these indexes.
    ''' </summary>
    Const TREE_TXNODE_INDEX As Byte = 0
    Const TREE_RXNODE_INDEX As Byte = 1

    ''' <summary>
    ''' Positions in cbxPDODataType, read by the ESI export. Positions 0 and 1 also index
    ''' sModbusDataType, where they pick "Bits" and "Words" for the Data Type row.
    ''' </summary>
    Const ESI_PDO_DATATYPE_BYTE As Byte = 0
    Const ESI_PDO_DATATYPE_WORD As Byte = 1
    Const ESI_PDO_DATATYPE_BITARR8 As Byte = 2
    Const ESI_PDO_DATATYPE_BITARR16 As Byte = 3


#End Region

#Region "STRUCTURE DEFINE"
    ''' <summary>
    ''' One Modbus command and its PDO mapping. UpdateModbusCMDTable or ImportSetting fill it,
    ''' ExportSetting saves it, and Add, the download and the ESI export read it. _iPDOSizeOfWord is
    ''' the number of PDO slots the command takes. _sModbusCMD is the whole script line written at
    ''' download.
    ''' </summary>
    Structure MODBUSCMDINFO
        Dim _bNetID As Integer
        Dim _bFunctionNo As Byte
        Dim _bDataDir As Byte
        Dim _iTrgMode As Integer
        Dim _iModAddr As Long
        Dim _iDataWidth As Byte
        Dim _iLen As Integer
        Dim _iPDOAddr As Integer
        Dim _iUpdateMode As Integer
        Dim _iCMDX As Integer
        Dim _iPDOSizeOfWord As Integer
        Dim _sModbusCMD As String
        Dim _iCMDDelay As Integer
    End Structure
#End Region

#Region "INTERNEL PORT PARAMETER"
    ''' <summary>
    ''' Command table with 256 entries. Entries 0 to iCMDIndex - 1 are committed. The entry at
    ''' iCMDIndex is the pending one, which UpdateModbusCMDTable rewrites from the grid after edits
    ''' and which Add then commits.
    ''' </summary>
    Dim sModCMDInfo(255) As MODBUSCMDINFO
    ''' <summary>
    ''' The function combo shows these strings, and the code finds the selected function by
    ''' comparing text. Each entry must therefore keep its exact wording and stay at the position
    ''' given by its MODBUS_FC constant.
    ''' </summary>
    Dim sModbusFunStr() As String = {"01 Read Coil Status (0x)[DO]", "02 Read Input Status (1x)[DI]", "03 Read Holding Registers (4x)[AO]", "04 Read Input Registers (3x)[AI]", "05 Force Single Coil[DO]", "06 Preset Single Register [AO]", "15 Force Multiple Coils [DO]", "16 Preset Multiple Registers [AO]"}
    Dim sModbusDataDir() As String = {"Read", "Write"}
    Dim sModbusDataType() As String = {"Bits", "Words", "DWords"}
    Dim iCMDIndex As Integer
    ''' <summary>
    ''' Behavior choices. UpdateModbusCMDTable turns position n above 0 into the bit 2^(n - 1) and
    ''' position 0 into 0, so "0x08 State Change" at position 4 gives 8. The hex prefix of each
    ''' label must keep matching that rule.
    ''' </summary>
    Dim sCMDXTypeStr() As String = {"0x00 Default", "0x01 Initial Value", "0x02 Byte Swap", "0x04 Word Swap", "0x08 State Change", "0x10 Constant", "0x20 Reserved 1", "0x40 Reserved 2", "0x80 Emergency Stop"}
    ''' <summary>
    ''' Total of extra delay lines for the committed commands, counted through CountDelayLines. The
    ''' download adds it to iCMDIndex to get the line count in its header.
    ''' </summary>
    Dim iCMDDelayIndex As Integer
    ''' <summary>
    ''' Next free slot in the RxPDO and TxPDO tree groups. Both start at 2 because SoftwareInit puts
    ''' two fixed nodes into each group. Each committed command moves the counter of its direction
    ''' on by its slot count, and the ESI export writes entries for every counted slot.
    ''' </summary>
    Dim iRXPDOIndex As Integer = 2
    Dim iTXPDOIndex As Integer = 2
    ''' <summary>
    ''' Set near the end of Form1_Load. Until then, CellEndEdit does not call UpdateModbusCMDTable.
    ''' </summary>
    Dim bFromLoadFlag As Boolean = False

#End Region


    ''' <summary>
    ''' Header fields for the download script, each ending in a comma. The SelectedIndexChanged
    ''' handlers of the serial combos fill them, and chkKeepMRTU fills sKeepEnable.
    ''' </summary>
    Dim sBaud, sParity, sDataSize, sStopBit, sKeepEnable As String
    ''' <summary>
    ''' Script text that the download assembles and then sends in 8-character pieces.
    ''' </summary>
    Public sCOMSENDBUF As String
    ''' <summary>
    ''' Result of the download preview. The download sets it to 0 and waits in a DoEvents loop until
    ''' it changes: 1 starts sending and 2 marks a download that cannot start. It is public, so it
    ''' can be set from outside this form.
    ''' </summary>
    Public bPreviewCMDFlag As Byte
    ''' <summary>
    ''' Default script, used when no command is committed. SoftwareInit builds it from the baud,
    ''' parity and stop bit fields as they are at that moment.
    ''' </summary>
    Dim sCOMSENDBUFINIT As String
    Dim ReadCount As Long
    ''' <summary>
    ''' False after a connect until the first received text containing a version string has been
    ''' parsed, so the version is read once per connection.
    ''' </summary>
    Dim bCheckVer As Boolean
    Dim sFWVer As String
    ''' <summary>
    ''' Undo snapshots are INI files in this folder named "Undo" plus Str(index). Str puts a leading
    ''' space before non-negative numbers, so the first snapshot is "Undo 0". u16UnDOIndex counts
    ''' the snapshots taken since the last reset.
    ''' </summary>
    Dim sUnDOFolderPath As String
    Dim u16UnDOIndex As UInt16

#Region "IOSTREAM"
    ''' <summary>
    ''' Win32 INI reader, ANSI entry point. Callers pass a buffer of 255 null characters and read
    ''' the value from that buffer afterwards. When the key is missing, the given default is copied
    ''' into the buffer instead.
    ''' </summary>
    Private Declare Function GetPrivateProfileString Lib "kernel32" Alias "GetPrivateProfileStringA" (ByVal lpApplicationName As String, ByVal lpKeyName As String, ByVal lpdefault As String, ByVal lpretrunedstring As String, ByVal nSize As Integer, ByVal lpFilename As String) As Integer

    ''' <summary>
    ''' Win32 INI writer. It creates the file or section when absent and replaces only the key it
    ''' writes, so other keys already in the file stay.
    ''' </summary>
    Private Declare Function WritePrivateProfileString Lib "kernel32" Alias "WritePrivateProfileStringA" ( _
                                 ByVal lpApplicationName As String, ByVal lpKeyName As String, _
                                 ByVal lpString As String, ByVal lpFilename As String) As Integer
#End Region


    Public Sub New()

        ' This call is required by the designer.
        InitializeComponent()


        ' Add any initialization after the InitializeComponent() call.

    End Sub

#Region "IOSTREAM TEXTBOX"
    ''' <summary>
    ''' Text-box editor of the cell being edited. EditingControlShowing assigns it for text rows so
    ''' that EditingControl_KeyPress filters the keys typed there.
    ''' </summary>
    Private WithEvents EditingControl As DataGridViewTextBoxEditingControl

    ''' <summary>
    ''' Clamps edited values. An emptied cell becomes 0 first, as the entry is built from numbers.
    ''' Net ID must be 1–248, else 1; address 0–65535, else 0. Length is 1 for
    ''' functions 05 and 06, at least 1 for 15, and 1–20 for 16 (out of range becomes 20), checked
    ''' when the length or the function is edited. Delay is at most 2000 ms, the largest the
    ''' download splits.
    ''' </summary>
    Private Sub dvgProperty_CellEndEdit(sender As System.Object, e As System.Windows.Forms.DataGridViewCellEventArgs) Handles dvgProperty.CellEndEdit
        Dim i As UInt16

        ' Example: clearing Net ID gives "0", which the range test below turns into "1". Clearing
        ' Address gives "0", which is in range and stays.
        If (CStr(dvgProperty.CurrentCell.Value) = "") Then
            dvgProperty.CurrentCell.Value = "0"
        End If
        Select Case dvgProperty.CurrentCell.RowIndex
            Case ROWINDEX_MODBUS_NETID
                If (Val(dvgProperty.Item(COLINDEX_VALUE, ROWINDEX_MODBUS_NETID).Value) < 1 Or Val(dvgProperty.Item(COLINDEX_VALUE, ROWINDEX_MODBUS_NETID).Value) > 248) Then
                    dvgProperty.Item(COLINDEX_VALUE, ROWINDEX_MODBUS_NETID).Value = "1"
                End If
            Case ROWINDEX_MODBUS_ADDR
                If (Val(dvgProperty.Item(COLINDEX_VALUE, ROWINDEX_MODBUS_ADDR).Value) < 0 Or Val(dvgProperty.Item(COLINDEX_VALUE, ROWINDEX_MODBUS_ADDR).Value) > 65535) Then
                    dvgProperty.Item(COLINDEX_VALUE, ROWINDEX_MODBUS_ADDR).Value = "00000"
                End If
            ' Both rows are checked here because choosing function 05 or 06 must also reset the
            ' length. The loop finds the selected function by its text. With function 16, a length
            ' of 25 or of 0 becomes 20; with function 15, a length of 0 becomes 1.
            Case ROWINDEX_MODBUS_LEN, ROWINDEX_MODBUS_FUNNO
                For i = 0 To MODBUS_FC16
                    If (sModbusFunStr(i) = CType(dvgProperty.Item(COLINDEX_VALUE, ROWINDEX_MODBUS_FUNNO).Value, String)) Then
                        If (i = MODBUS_FC06 Or i = MODBUS_FC05) Then
                            dvgProperty.Item(COLINDEX_VALUE, ROWINDEX_MODBUS_LEN).Value = "1"
                        End If
                        If (i = MODBUS_FC15 And Val(dvgProperty.Item(COLINDEX_VALUE, ROWINDEX_MODBUS_LEN).Value) < 1) Then
                            dvgProperty.Item(COLINDEX_VALUE, ROWINDEX_MODBUS_LEN).Value = "1"
                        End If
                        If (i = MODBUS_FC16) Then
                            If (Val(dvgProperty.Item(COLINDEX_VALUE, ROWINDEX_MODBUS_LEN).Value) < 1 Or Val(dvgProperty.Item(COLINDEX_VALUE, ROWINDEX_MODBUS_LEN).Value) > 20) Then
                                dvgProperty.Item(COLINDEX_VALUE, ROWINDEX_MODBUS_LEN).Value = "20"
                            End If
                        End If
                    End If
                Next

            Case ROWINDEX_MODBUS_DELAY
                If (Val(dvgProperty.Item(COLINDEX_VALUE, ROWINDEX_MODBUS_DELAY).Value) > 2000) Then
                    dvgProperty.Item(COLINDEX_VALUE, ROWINDEX_MODBUS_DELAY).Value = "2000"
                End If
        End Select

        ' Rebuilds the pending entry so the derived rows (direction, data type, command string,
        ' PDO address) follow the edit at once.
        If (bFromLoadFlag = True) Then
            UpdateModbusCMDTable()
        End If


    End Sub


    ''' <summary>
    ''' Limits how many characters each text row accepts while editing. CellEndEdit still clamps the
    ''' value afterwards, so an address of 99999 passes here and becomes 00000 there. Combo rows and
    ''' the command-string row get no limit and leave EditingControl unchanged.
    ''' </summary>
    Private Sub dvgProperty_EditingControlShowing(sender As Object, _
      e As System.Windows.Forms.DataGridViewEditingControlShowingEventArgs) Handles dvgProperty.EditingControlShowing

        If dvgProperty.CurrentCell.ColumnIndex = COLINDEX_VALUE Then

            Select Case dvgProperty.CurrentCell.RowIndex
                Case ROWINDEX_MODBUS_NETID
                    Me.EditingControl = CType(e.Control,  _
                      DataGridViewTextBoxEditingControl)
                    CType(e.Control, TextBox).MaxLength = 3

                Case ROWINDEX_MODBUS_FUNNO

                Case ROWINDEX_MODBUS_ADDR
                    Me.EditingControl = CType(e.Control, _
                     DataGridViewTextBoxEditingControl)
                    CType(e.Control, TextBox).MaxLength = 5
                Case ROWINDEX_MODBUS_LEN
                    Me.EditingControl = CType(e.Control, _
                      DataGridViewTextBoxEditingControl)
                    CType(e.Control, TextBox).MaxLength = 2
                Case ROWINDEX_MODBUS_DATATYPE

                Case ROWINDEX_MODBUS_DATADIR

                Case ROWINDEX_ECAT_PDOADDR
                    Me.EditingControl = CType(e.Control,  _
                      DataGridViewTextBoxEditingControl)
                    CType(e.Control, TextBox).MaxLength = 3

                Case ROWINDEX_MODBUS_COMMANSTR

                Case ROWINDEX_ECAT_UPDATEMODE
                    Me.EditingControl = CType(e.Control, _
                      DataGridViewTextBoxEditingControl)
                    CType(e.Control, TextBox).MaxLength = 2

                Case ROWINDEX_ECAT_CMDX

                Case ROWINDEX_MODBUS_DELAY
                    Me.EditingControl = CType(e.Control, _
                  DataGridViewTextBoxEditingControl)
                    CType(e.Control, TextBox).MaxLength = 4

            End Select
        End If

    End Sub

    ''' <summary>
    ''' Filters keys while a value cell is edited. The update mode row accepts decimal digits and
    ''' the hex letters A–F in either case, since UpdateModbusCMDTable reads it as hex. Every other
    ''' text row accepts decimal digits only. With at most two characters, update mode stays within
    ''' 00–FF.
    ''' </summary>
    Private Sub EditingControl_KeyPress( _
  ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) _
  Handles EditingControl.KeyPress


        Select Case dvgProperty.CurrentCell.ColumnIndex
            Case COLINDEX_VALUE
                Select Case dvgProperty.CurrentCell.RowIndex


                    Case ROWINDEX_ECAT_UPDATEMODE
                        If ((Char.IsDigit(e.KeyChar) Or _
                            e.KeyChar = "A"c Or e.KeyChar = "B"c Or e.KeyChar = "C"c Or _
                        e.KeyChar = "D"c Or e.KeyChar = "E"c Or e.KeyChar = "F"c Or _
                        e.KeyChar = "a"c Or e.KeyChar = "b"c Or e.KeyChar = "c"c Or _
                        e.KeyChar = "d"c Or e.KeyChar = "e"c Or e.KeyChar = "f"c) = False) Then
                            e.Handled = True
                        End If
                    Case Else
                        If (Char.IsDigit(e.KeyChar) = False) Then
                            e.Handled = True
                        End If
                End Select
        End Select
    End Sub
#End Region
    ''' <summary>
    ''' Resets the form to an empty project. The tree gets the root, two groups and two fixed nodes
    ''' per group, and the grid gets its eleven rows with default values. The command, delay and
    ''' slot counters go back to their start values, and the serial combos get their defaults. The
    ''' entries of sModCMDInfo are left as they are; resetting iCMDIndex makes later commands
    ''' overwrite them.
    ''' </summary>
    Public Sub SoftwareInit()
        Dim ModbusFCComboBoxCell As DataGridViewComboBoxCell = New DataGridViewComboBoxCell()
        Dim ModbusDirComboBoxCell As DataGridViewComboBoxCell = New DataGridViewComboBoxCell()
        Dim CMDXComboBoxCell As DataGridViewComboBoxCell = New DataGridViewComboBoxCell()


        tvPDOInfo.Nodes.Clear()
        tvPDOInfo.Nodes.Add("ECAT-2610 Communicator - Slave")
        tvPDOInfo.Nodes(0).Nodes.Add("TxPDO")
        tvPDOInfo.Nodes(0).Nodes.Add("RxPDO")
        tvPDOInfo.Nodes(0).Nodes(TREE_TXNODE_INDEX).Nodes.Add("2610SYS0")
        tvPDOInfo.Nodes(0).Nodes(TREE_TXNODE_INDEX).Nodes.Add("2610SYS1")
        tvPDOInfo.Nodes(0).Nodes(TREE_RXNODE_INDEX).Nodes.Add("2610CTL0")
        tvPDOInfo.Nodes(0).Nodes(TREE_RXNODE_INDEX).Nodes.Add("2610CTL1")


        ' The row order here must match the ROWINDEX_* constants.
        dvgProperty.RowCount = 11
        ' The labels show the ranges that CellEndEdit enforces.
        dvgProperty.Item(COLINDEX_NAME, ROWINDEX_MODBUS_NETID).Value = "Net ID(1-248)"
        dvgProperty.Item(COLINDEX_VALUE, ROWINDEX_MODBUS_NETID).Value = "1"

        dvgProperty.Item(COLINDEX_NAME, ROWINDEX_MODBUS_FUNNO).Value = "Modbus function"

        ModbusFCComboBoxCell.Items.Add(sModbusFunStr(MODBUS_FC01))
        ModbusFCComboBoxCell.Items.Add(sModbusFunStr(MODBUS_FC02))
        ModbusFCComboBoxCell.Items.Add(sModbusFunStr(MODBUS_FC03))
        ModbusFCComboBoxCell.Items.Add(sModbusFunStr(MODBUS_FC04))
        ModbusFCComboBoxCell.Items.Add(sModbusFunStr(MODBUS_FC05))
        ModbusFCComboBoxCell.Items.Add(sModbusFunStr(MODBUS_FC06))
        ModbusFCComboBoxCell.Items.Add(sModbusFunStr(MODBUS_FC15))
        ModbusFCComboBoxCell.Items.Add(sModbusFunStr(MODBUS_FC16))
        ' Replaces the plain value cell with a combo cell. The value set next must be one of its
        ' items, which is why the same sModbusFunStr text is used.
        dvgProperty.Item(COLINDEX_VALUE, ROWINDEX_MODBUS_FUNNO) = ModbusFCComboBoxCell
        dvgProperty.Item(COLINDEX_VALUE, ROWINDEX_MODBUS_FUNNO).Value = sModbusFunStr(MODBUS_FC01)

        dvgProperty.Item(COLINDEX_NAME, ROWINDEX_MODBUS_ADDR).Value = "Modbus Address(0-65535)"
        dvgProperty.Item(COLINDEX_VALUE, ROWINDEX_MODBUS_ADDR).Value = "00000"

        dvgProperty.Item(COLINDEX_NAME, ROWINDEX_MODBUS_LEN).Value = "Modbus Length"
        dvgProperty.Item(COLINDEX_VALUE, ROWINDEX_MODBUS_LEN).Value = "1"

        dvgProperty.Item(COLINDEX_NAME, ROWINDEX_MODBUS_DATATYPE).Value = "Data Type"
        dvgProperty.Item(COLINDEX_VALUE, ROWINDEX_MODBUS_DATATYPE).Value = sModbusDataType(ESI_PDO_DATATYPE_BYTE)
        ' Data Type and Data Direction are read-only because UpdateModbusCMDTable derives both
        ' from the selected function.
        dvgProperty.Item(COLINDEX_VALUE, ROWINDEX_MODBUS_DATATYPE).ReadOnly = True

        dvgProperty.Item(COLINDEX_NAME, ROWINDEX_MODBUS_DATADIR).Value = "Data Direction"
        ModbusDirComboBoxCell.Items.Add(sModbusDataDir(0))
        ModbusDirComboBoxCell.Items.Add(sModbusDataDir(1))
        dvgProperty.Item(COLINDEX_VALUE, ROWINDEX_MODBUS_DATADIR) = ModbusDirComboBoxCell
        dvgProperty.Item(COLINDEX_VALUE, ROWINDEX_MODBUS_DATADIR).Value = sModbusDataDir(0)
        dvgProperty.Item(COLINDEX_VALUE, ROWINDEX_MODBUS_DATADIR).ReadOnly = True

        dvgProperty.Item(COLINDEX_NAME, ROWINDEX_ECAT_PDOADDR).Value = "EtherCAT PDO Address"
        ' Slot 2 is the first free slot after the two fixed nodes. UpdateModbusCMDTable overwrites
        ' this value with the actual next slot.
        dvgProperty.Item(COLINDEX_VALUE, ROWINDEX_ECAT_PDOADDR).Value = "2"

        dvgProperty.Item(COLINDEX_NAME, ROWINDEX_ECAT_UPDATEMODE).Value = "Update Mode(HEX)"
        ' Two hex digits, later parsed with an "&h" prefix in UpdateModbusCMDTable.
        dvgProperty.Item(COLINDEX_VALUE, ROWINDEX_ECAT_UPDATEMODE).Value = "00"

        dvgProperty.Item(COLINDEX_NAME, ROWINDEX_ECAT_CMDX).Value = "Behavior(HEX)"
        CMDXComboBoxCell.Items.Add(sCMDXTypeStr(0))
        CMDXComboBoxCell.Items.Add(sCMDXTypeStr(1))
        CMDXComboBoxCell.Items.Add(sCMDXTypeStr(2))
        CMDXComboBoxCell.Items.Add(sCMDXTypeStr(3))
        CMDXComboBoxCell.Items.Add(sCMDXTypeStr(4))
        CMDXComboBoxCell.Items.Add(sCMDXTypeStr(5))
        CMDXComboBoxCell.Items.Add(sCMDXTypeStr(6))
        CMDXComboBoxCell.Items.Add(sCMDXTypeStr(7))
        CMDXComboBoxCell.Items.Add(sCMDXTypeStr(8))
        dvgProperty.Item(COLINDEX_VALUE, ROWINDEX_ECAT_CMDX) = CMDXComboBoxCell
        ' Position 0 stands for no behavior bit, so the default command sets none.
        dvgProperty.Item(COLINDEX_VALUE, ROWINDEX_ECAT_CMDX).Value = sCMDXTypeStr(0)

        dvgProperty.Item(COLINDEX_NAME, ROWINDEX_MODBUS_COMMANSTR).Value = "Modbus CMD String"
        dvgProperty.Item(COLINDEX_VALUE, ROWINDEX_MODBUS_COMMANSTR).Value = ""

        dvgProperty.Item(COLINDEX_NAME, ROWINDEX_MODBUS_DELAY).Value = "Delay Between Polls(ms)"
        ' A delay of 0 adds no extra delay lines to the download.
        dvgProperty.Item(COLINDEX_VALUE, ROWINDEX_MODBUS_DELAY).Value = "0"

        ' The counters go back together with the tree, so slot numbers and node positions agree
        ' again.
        iCMDIndex = 0
        iCMDDelayIndex = 0
        iTXPDOIndex = 2
        iRXPDOIndex = 2
        tvPDOInfo.Nodes(0).ExpandAll()
        ' Setting the indexes raises the SelectedIndexChanged handlers, which fill sBaud, sParity
        ' and sStopBit; position 8 is 115200. These strings must be set before sCOMSENDBUFINIT is
        ' built below. Data size is fixed at 8, so its combo is disabled.
        cbxBaud.SelectedIndex = 8
        cbxParity.SelectedIndex = 0
        cbxDSize.SelectedIndex = 1
        cbxDSize.Enabled = False
        cbxStopbit.SelectedIndex = 0

        ' Default script: header fields each closed by a comma and CR, a line count of 3, then
        ' three command lines. Each command line has the form UpdateModbusCMDTable produces: six
        ' bytes, then the PDO address, update mode and behavior. Its seven-value group is all
        ' zeros, where the download puts sKeepEnable in second place.
        sCOMSENDBUFINIT = sBaud + vbCr + sParity + vbCr + sStopBit + vbCr + "100" + "," + vbCr + "0," + vbCr + "0," + vbCr + "0," + vbCr + "0 0 0 0 0 0 0," + vbCr + "3," + vbCr + _
        "FF 03 00 00 00 02, 02, 00, 00," + vbCr + _
        "FF 06 00 00 00 64, 02, 00, 00," + vbCr + _
        "FF 06 00 01 00 64, 02, 00, 00," + vbCr
    End Sub
    ''' <summary>
    ''' The startup order matters. SoftwareInit fills the grid, UpdateModbusCMDTable builds the
    ''' first pending entry from it, and only after that does bFromLoadFlag let cell edits rebuild
    ''' the entry. btnReset_Click then runs SoftwareInit again and zeros the undo count. The undo
    ''' folder is created if missing, and snapshots already in it stay on disk.
    ''' </summary>
    Private Sub Form1_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load
        dvgProperty.DefaultCellStyle.Font = New System.Drawing.Font("Noto Sans SemCond", 9)
        ' Word is the default PDO data type for the ESI export.
        cbxPDODataType.SelectedIndex = ESI_PDO_DATATYPE_WORD
        SoftwareInit()
        UpdateModbusCMDTable()
        bFromLoadFlag = True
        btnReset_Click(sender, e)
        sUnDOFolderPath = Application.StartupPath + "\" + "Undo"
        IO.Directory.CreateDirectory(sUnDOFolderPath)
        u16UnDOIndex = 0

    End Sub

    ''' <summary>
    ''' The serial port raises this event on a secondary thread. Invoke moves the reading onto the
    ''' UI thread, where the text box can be touched, and waits until it finishes.
    ''' </summary>
    Private Sub ECAT2610Console_DataReceived(ByVal sender As Object, ByVal e As System.IO.Ports.SerialDataReceivedEventArgs) Handles ECAT2610Console.DataReceived
        Me.Invoke(New EventHandler(AddressOf ECAT2610Console_Receiving))
    End Sub

    ''' <summary>
    ''' Waits 100 ms on the UI thread so that more of a reply can arrive, reads all buffered text,
    ''' and drops anything still left in the input buffer. It then appends the text to the console
    ''' box and looks for a version string until one has been found. Any exception is shown in a
    ''' message box.
    ''' </summary>
    Private Sub ECAT2610Console_Receiving(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim strRead As String
        Try
            If ECAT2610Console.BytesToRead > 0 Then
                Threading.Thread.Sleep(100)
                strRead = ECAT2610Console.ReadExisting()
                ECAT2610Console.DiscardInBuffer()
                tbxComMessage.Text = tbxComMessage.Text + strRead
                If (bCheckVer = False) Then
                    ECAT2610GetFWVersion(strRead)
                End If
                tbxComMessage.SelectionStart = tbxComMessage.Text.Length
                tbxComMessage.ScrollToCaret()
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Takes the four characters after "Ver. "; for example, "Ver. 2.31" gives "2.31". A version
    ''' below 2.4 by Val forces chkKeepMRTU checked and disabled, which sets sKeepEnable to "0"; 2.4
    ''' and above enable it again. Returns an empty string when the key is absent. Fewer than four
    ''' characters after the key make Substring throw, and the caller's Try reports that.
    ''' </summary>
    Private Function ECAT2610GetFWVersion(ByVal strText As String) As String
        Dim strKey As String = "Ver. "
        Dim FirmwareVer As String
        Dim i As System.Int32
        i = strText.IndexOf(strKey)
        If i >= 0 Then
            i = i + strKey.Length
            FirmwareVer = strText.Substring(i, 4)
            ToolStripStatusLabel2.Text = "Firmware Version:" + FirmwareVer
            sFWVer = FirmwareVer
            If (Val(sFWVer) < 2.4) Then
                chkKeepMRTU.Checked = True
                chkKeepMRTU.Enabled = False
            Else
                chkKeepMRTU.Enabled = True
            End If
            bCheckVer = True
            Return FirmwareVer
        Else : Return ""
        End If
    End Function

    ''' <summary>
    ''' Closes the port through the connect toggle when it is open; End then stops the whole
    ''' process.
    ''' </summary>
    Private Sub btnExit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        If btnConnect.Text = "&Disconnect" Then
            btnConnect_Click(sender, e)
        End If
        End
    End Sub

    ''' <summary>
    ''' "CLEARSCR" is handled locally by clearing the console box. Any other text goes to the device
    ''' with a CR ending.
    ''' </summary>
    Private Sub btnSendData_Click(sender As System.Object, e As System.EventArgs) Handles btnSendData.Click

        Try
            If (cbxConsoleCMD.Text = "CLEARSCR") Then
                tbxComMessage.Text = ""
            Else
                ECAT2610Console.Write(cbxConsoleCMD.Text + vbCr)
            End If


        Catch ex As Exception
            MessageBox.Show(ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' The button caption is the connection state: "&amp;Connect" means closed and
    ''' "&amp;Disconnect" means open, and other handlers test the caption rather than the port. The
    ''' PC side always opens at 115200 baud, 8 data bits and one stop bit. The baud and parity
    ''' combos only set fields of the downloaded script.
    ''' </summary>
    Private Sub btnConnect_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnConnect.Click

        If btnConnect.Text = "&Connect" Then
            ECAT2610Console.BaudRate = 115200      'MRTU commucation
            ECAT2610Console.DataBits = 8
            ECAT2610Console.StopBits = IO.Ports.StopBits.One

            ECAT2610Console.PortName = "COM" + Me.tbxCOMNum.Text
            Me.ToolStripStatusLabel1.Text = "Connecting....."
            Try
                ECAT2610Console.Open()    ' Open the serial port and check for it, giving an error if we found no serial port
                If ECAT2610Console.IsOpen = True Then
                    tbxCOMNum.Enabled = False
                    btnConnect.Text = "&Disconnect"
                    ToolStripStatusLabel1.Text = "Connect"
                    gpConsoleMsg.Text = "Console Message(" + "COM" + tbxCOMNum.Text + " Connecting...)"
                    ' Asks the device for its status text and clears bCheckVer so the reply is
                    ' searched for the firmware version.
                    ECAT2610Console.Write("SHOW0" + vbCr)
                    bCheckVer = False
                End If
            Catch ex As Exception
                MessageBox.Show(ex.Message)
            End Try
        Else
            ECAT2610Console.Close()
            Try
                ECAT2610Console.Close() ' Close the serial port
                If ECAT2610Console.IsOpen = False Then
                    tbxCOMNum.Enabled = True
                    btnConnect.Text = "&Connect"
                    ToolStripStatusLabel1.Text = "Disconnect"
                    gpConsoleMsg.Text = "Console Message(Disconnect)"

                End If
            Catch ex As Exception
                MessageBox.Show(ex.Message)
            End Try
        End If

    End Sub

    ''' <summary>
    ''' Commits the pending entry. A snapshot of the state before the commit goes to the next undo
    ''' file. The entry is then rebuilt from the grid and its slots are added as tree nodes. The
    ''' slot counter of its direction and iCMDIndex move on, its delay lines are counted, and the
    ''' next pending entry is built at the new index. Example: function 03, length 3 and a TxPDO
    ''' counter of 2 give nodes IN02, IN03 and IN04, and the counter becomes 5.
    ''' </summary>
    Private Sub btnAddCMD_Click(sender As System.Object, e As System.EventArgs) Handles btnAddCMD.Click
        Dim bDataDir As Byte
        Dim bFunNum, bNetD As Byte
        Dim bCMDX, bCMDDelay As Integer
        Dim iAddr As Integer
        Dim iDataLen As Integer
        Dim u16PDOSizeOfWord As UInt16
        Dim iUpdateMode As Integer
        Dim i As Integer
        Dim ModbusCMDStr As String
        Dim UnDOFileName As String

        UnDOFileName = sUnDOFolderPath + "\" + "Undo" + Str(u16UnDOIndex)

        ' Appending empty text leaves an old snapshot as it is. ExportSetting then replaces the
        ' keys it writes. Sections beyond the current command count stay in the file but are never
        ' read, because ImportSetting reads only CMDNUM command sections.
        If (IO.File.Exists(UnDOFileName)) Then
            My.Computer.FileSystem.WriteAllText(UnDOFileName, "", True)
        End If
        ExportSetting(UnDOFileName)
        u16UnDOIndex = u16UnDOIndex + 1
        btnUNDOCMD.Visible = True

        ' Rebuilds the pending entry so the committed values match the grid, even when no edit has
        ' rebuilt it since the last change.
        UpdateModbusCMDTable()

        bDataDir = sModCMDInfo(iCMDIndex)._bDataDir
        u16PDOSizeOfWord = sModCMDInfo(iCMDIndex)._iPDOSizeOfWord
        bNetD = sModCMDInfo(iCMDIndex)._bNetID
        bFunNum = sModCMDInfo(iCMDIndex)._bFunctionNo
        iAddr = sModCMDInfo(iCMDIndex)._iModAddr
        iDataLen = sModCMDInfo(iCMDIndex)._iLen
        iUpdateMode = sModCMDInfo(iCMDIndex)._iUpdateMode
        bCMDX = sModCMDInfo(iCMDIndex)._iCMDX
        ModbusCMDStr = sModCMDInfo(iCMDIndex)._sModbusCMD
        bCMDDelay = sModCMDInfo(iCMDIndex)._iCMDDelay


        If (bDataDir = 0) Then
            For i = 0 To u16PDOSizeOfWord - 1
                ' Nodes(iTXPDOIndex + i) finds the new node only because the child count of the
                ' group equals the slot counter. The two fixed nodes fill
                ' slots 0 and 1, and each added node takes the next slot, so nothing else may add
                ' or remove children of these groups.
                tvPDOInfo.Nodes(0).Nodes(TREE_TXNODE_INDEX).Nodes.Add("IN" + Hex0(iTXPDOIndex + i))   'Tx PDO
                tvPDOInfo.Nodes(0).Nodes(TREE_TXNODE_INDEX).Nodes(iTXPDOIndex + i).Nodes.Add("NET ID =" & bNetD)
                tvPDOInfo.Nodes(0).Nodes(TREE_TXNODE_INDEX).Nodes(iTXPDOIndex + i).Nodes.Add("Function Code =" & bFunNum)
                tvPDOInfo.Nodes(0).Nodes(TREE_TXNODE_INDEX).Nodes(iTXPDOIndex + i).Nodes.Add("Address =" & iAddr)
                tvPDOInfo.Nodes(0).Nodes(TREE_TXNODE_INDEX).Nodes(iTXPDOIndex + i).Nodes.Add("Length =" & iDataLen)
                tvPDOInfo.Nodes(0).Nodes(TREE_TXNODE_INDEX).Nodes(iTXPDOIndex + i).Nodes.Add("Update Mode = 0x" + Hex0(iUpdateMode))
                tvPDOInfo.Nodes(0).Nodes(TREE_TXNODE_INDEX).Nodes(iTXPDOIndex + i).Nodes.Add("CMDX = 0x" + Hex0(bCMDX))
                tvPDOInfo.Nodes(0).Nodes(TREE_TXNODE_INDEX).Nodes(iTXPDOIndex + i).Nodes.Add("Raw Data=" + ModbusCMDStr)
                tvPDOInfo.Nodes(0).Nodes(TREE_TXNODE_INDEX).Nodes(iTXPDOIndex + i).Nodes.Add("Delay=" & bCMDDelay)
            Next
            ' Advances by the slot count, so the next command starts after the nodes just added.
            ' UpdateModbusCMDTable below shows this as the new PDO address.
            iTXPDOIndex = iTXPDOIndex + u16PDOSizeOfWord
        Else
            For i = 0 To u16PDOSizeOfWord - 1
                ' Write commands get "OUT" labels in the RxPDO group, numbered the same way as the
                ' TxPDO slots above.
                tvPDOInfo.Nodes(0).Nodes(TREE_RXNODE_INDEX).Nodes.Add("OUT" + Hex0(iRXPDOIndex + i))  'Rx PDO
                tvPDOInfo.Nodes(0).Nodes(TREE_RXNODE_INDEX).Nodes(iRXPDOIndex + i).Nodes.Add("NET ID=" & bNetD)
                tvPDOInfo.Nodes(0).Nodes(TREE_RXNODE_INDEX).Nodes(iRXPDOIndex + i).Nodes.Add("Function Code =" & bFunNum)
                tvPDOInfo.Nodes(0).Nodes(TREE_RXNODE_INDEX).Nodes(iRXPDOIndex + i).Nodes.Add("Address =" & iAddr)
                tvPDOInfo.Nodes(0).Nodes(TREE_RXNODE_INDEX).Nodes(iRXPDOIndex + i).Nodes.Add("Length =" & iDataLen)
                tvPDOInfo.Nodes(0).Nodes(TREE_RXNODE_INDEX).Nodes(iRXPDOIndex + i).Nodes.Add("Update Mode = 0x" + Hex0(iUpdateMode))
                tvPDOInfo.Nodes(0).Nodes(TREE_RXNODE_INDEX).Nodes(iRXPDOIndex + i).Nodes.Add("CMDX = 0x" + Hex0(bCMDX))
                tvPDOInfo.Nodes(0).Nodes(TREE_RXNODE_INDEX).Nodes(iRXPDOIndex + i).Nodes.Add("Raw Data=" + ModbusCMDStr)
                tvPDOInfo.Nodes(0).Nodes(TREE_RXNODE_INDEX).Nodes(iRXPDOIndex + i).Nodes.Add("Delay=" & bCMDDelay)
            Next
            ' Same advance as for TxPDO, on the RxPDO counter.
            iRXPDOIndex = iRXPDOIndex + u16PDOSizeOfWord
        End If

        ' Commits the entry: export, download and ESI now include it, and the next pending entry
        ' goes to the following index.
        iCMDIndex = iCMDIndex + 1

        ' The delay is counted with the same rule the download uses to split it, so the header
        ' line count stays correct.
        iCMDDelayIndex = iCMDDelayIndex + CountDelayLines(bCMDDelay)

        ' Builds the next pending entry from the unchanged grid, now with the new PDO address.
        UpdateModbusCMDTable()

    End Sub
    ''' <summary>
    ''' Counts the extra delay lines the download inserts after a command: one for 1–255 ms,
    ''' ceil(delay / 100) for 256–2000 ms. Example: 350 ms gives 4, three of 100 and one of 50.
    ''' The total goes into the line count of the download header, so this rule must match the
    ''' splitting in DownloadToolStripMenuItem_Click. ADD and Import both count through it.
    ''' </summary>
    Private Function CountDelayLines(ByVal bCMDDelay As Integer) As Integer
        If (bCMDDelay > 0 And bCMDDelay < 256) Then
            Return 1
        ElseIf (bCMDDelay > 255 And bCMDDelay <= 2000) Then
            Return CInt(Math.Ceiling(bCMDDelay / 100))
        End If
        Return 0
    End Function
    ''' <summary>
    ''' Returns two-digit uppercase hex text; for example, 10 gives "0A" and 100 gives "64". The
    ''' parameter is a Byte, so an argument outside 0–255 fails in the conversion before the call.
    ''' </summary>
    Public Function Hex0(ByVal bValue As Byte) As String
        Return (Hex(bValue).PadLeft(2, "0"c))
    End Function
    ''' <summary>
    ''' Rebuilds the pending entry sModCMDInfo(iCMDIndex) from the grid and writes the derived
    ''' direction, data type, command string and PDO address back into the grid. The command string
    ''' is the request as hex bytes, then the PDO address, update mode and behavior. For example,
    ''' net 1, function 03, address 0 and length 2 at TxPDO slot 2 give "01 03 00 00 00 02, 02, 00,
    ''' 00,". It changes only the pending entry and the grid, never the counters.
    ''' </summary>
    Public Sub UpdateModbusCMDTable()
        Dim ModbusArray(255) As Object
        Dim bFunCode As Byte
        Dim bIndex As Byte
        Dim bDataDir, bDataWidth As Byte

        ModbusArray(0) = CByte(dvgProperty.Item(COLINDEX_VALUE, ROWINDEX_MODBUS_NETID).Value)

        ' Finds the function by comparing text. bFunCode starts at 0, so text that matches no
        ' entry is treated as function 01.
        For bIndex = 0 To MODBUS_FC16 Step 1
            If dvgProperty.Item(COLINDEX_VALUE, ROWINDEX_MODBUS_FUNNO).Value = sModbusFunStr(bIndex) Then
                bFunCode = bIndex
            End If
        Next

        ' Each function fixes the code byte, the direction and the data width. Reads get direction
        ' 0, which Add places under TxPDO, and writes get 1, placed under RxPDO. The width is 1
        ' for coil and input bits and 16 for registers.
        Select Case bFunCode
            Case MODBUS_FC01
                ModbusArray(1) = &H1
                dvgProperty.Item(COLINDEX_VALUE, ROWINDEX_MODBUS_DATADIR).Value = sModbusDataDir(0)
                bDataDir = 0
                bDataWidth = 1
            Case MODBUS_FC02
                ModbusArray(1) = &H2
                dvgProperty.Item(COLINDEX_VALUE, ROWINDEX_MODBUS_DATADIR).Value = sModbusDataDir(0)
                bDataDir = 0
                bDataWidth = 1
            Case MODBUS_FC03
                ModbusArray(1) = &H3
                dvgProperty.Item(COLINDEX_VALUE, ROWINDEX_MODBUS_DATADIR).Value = sModbusDataDir(0)
                bDataDir = 0
                bDataWidth = 16
            Case MODBUS_FC04
                ModbusArray(1) = &H4
                dvgProperty.Item(COLINDEX_VALUE, ROWINDEX_MODBUS_DATADIR).Value = sModbusDataDir(0)
                bDataDir = 0
                bDataWidth = 16
            Case MODBUS_FC05
                ModbusArray(1) = &H5
                dvgProperty.Item(COLINDEX_VALUE, ROWINDEX_MODBUS_DATADIR).Value = sModbusDataDir(1)
                bDataDir = 1
                bDataWidth = 1
            Case MODBUS_FC06
                ModbusArray(1) = &H6
                dvgProperty.Item(COLINDEX_VALUE, ROWINDEX_MODBUS_DATADIR).Value = sModbusDataDir(1)
                bDataDir = 1
                bDataWidth = 16
            Case MODBUS_FC15
                ModbusArray(1) = &HF
                dvgProperty.Item(COLINDEX_VALUE, ROWINDEX_MODBUS_DATADIR).Value = sModbusDataDir(1)
                bDataDir = 1
                bDataWidth = 1
            Case MODBUS_FC16
                ModbusArray(1) = &H10
                dvgProperty.Item(COLINDEX_VALUE, ROWINDEX_MODBUS_DATADIR).Value = sModbusDataDir(1)
                bDataDir = 1
                bDataWidth = 16
        End Select

        If (bDataWidth = 1) Then
            dvgProperty.Item(COLINDEX_VALUE, ROWINDEX_MODBUS_DATATYPE).Value = sModbusDataType(ESI_PDO_DATATYPE_BYTE)
        Else
            dvgProperty.Item(COLINDEX_VALUE, ROWINDEX_MODBUS_DATATYPE).Value = sModbusDataType(ESI_PDO_DATATYPE_WORD)
        End If

        ' Splits the address into high and low bytes; for example, 1000 gives 03 and E8.
        ModbusArray(2) = CInt(dvgProperty.Item(COLINDEX_VALUE, ROWINDEX_MODBUS_ADDR).Value) \ &H100 And &HFF
        ModbusArray(3) = CInt(dvgProperty.Item(COLINDEX_VALUE, ROWINDEX_MODBUS_ADDR).Value) And &HFF

        ' Functions 05 and 06 carry their value in these two bytes instead of a length, and it is
        ' left at 00 00 here.
        If (bFunCode = MODBUS_FC05) Then
            ModbusArray(4) = 0
            ModbusArray(5) = 0
        ElseIf (bFunCode = MODBUS_FC06) Then
            ModbusArray(4) = 0
            ModbusArray(5) = 0
        Else
            ModbusArray(4) = CInt(dvgProperty.Item(COLINDEX_VALUE, ROWINDEX_MODBUS_LEN).Value) \ &H100 And &HFF
            ModbusArray(5) = CInt(dvgProperty.Item(COLINDEX_VALUE, ROWINDEX_MODBUS_LEN).Value) And 255
        End If

        Dim ModbusCMDStr As String

        Dim n As Byte


        ModbusCMDStr = Hex0(ModbusArray(0)) + " " + Hex0(ModbusArray(1)) + " " + Hex0(ModbusArray(2)) + " " + Hex0(ModbusArray(3)) + " " + Hex0(ModbusArray(4)) + " " + Hex0(ModbusArray(5))

        If (bFunCode = MODBUS_FC15) Then
            ' Force Multiple Coils carries a byte count of ceil(length / 8), then that many zero
            ' data bytes; for example, 10 coils give " 02 00 00".
            ModbusArray(6) = CByte(Math.Ceiling(dvgProperty.Item(COLINDEX_VALUE, ROWINDEX_MODBUS_LEN).Value / 8))
            ModbusCMDStr = ModbusCMDStr + " " + Hex0(ModbusArray(6))
            For n = 0 To CType(ModbusArray(6) - 1, Byte) Step 1
                ModbusArray(7 + n) = 0       'ModbusArray(7 to ..) Force Data
                ModbusCMDStr = ModbusCMDStr + " " + Hex0(ModbusArray(7 + n))
            Next
        ElseIf (bFunCode = MODBUS_FC16) Then
            ' Register writes carry a byte count of two per register followed by zero data bytes;
            ' 3 registers give " 06" and six "00". dvgProperty_CellEndEdit keeps the length at
            ' 1–20 when it or the function is edited with 16 selected, so the count is at most 40.
            ModbusArray(6) = CByte(dvgProperty.Item(COLINDEX_VALUE, ROWINDEX_MODBUS_LEN).Value * 2)
            ModbusCMDStr = ModbusCMDStr + " " + Hex0(ModbusArray(6))
            For n = 0 To CType(ModbusArray(6) - 1, Byte) Step 1
                ModbusArray(7 + n) = 0       'ModbusArray(7 to ..) Force Data
                ModbusCMDStr = ModbusCMDStr + " " + Hex0(ModbusArray(7 + n))
            Next
        End If

        Dim iUpdateMode As Integer
        ' Reads the two hex digits as a Byte by prefixing "&h", so "1F" gives 31.
        iUpdateMode = CType("&h" + dvgProperty.Item(COLINDEX_VALUE, ROWINDEX_ECAT_UPDATEMODE).Value, Byte)

        Dim bCMDX As Integer
        ' Maps the selected behavior to its bit. Text that matches no entry leaves bCMDX at 0.
        For n = 0 To CMD_TYPENUM - 1 Step 1
            If dvgProperty.Item(COLINDEX_VALUE, ROWINDEX_ECAT_CMDX).Value = sCMDXTypeStr(n) Then
                If (n > 0) Then
                    bCMDX = 2 ^ (n - 1)
                Else
                    bCMDX = 0
                End If
                Exit For
            End If
        Next


        ' The PDO address is the next free slot of the direction's group, so it holds only while
        ' this entry is pending. Add moves the counter after using it.
        If (bDataDir = 0) Then
            sModCMDInfo(iCMDIndex)._iPDOAddr = iTXPDOIndex
        Else
            sModCMDInfo(iCMDIndex)._iPDOAddr = iRXPDOIndex
        End If

        ModbusCMDStr = ModbusCMDStr + ", " + Hex0(sModCMDInfo(iCMDIndex)._iPDOAddr) + ", " + Hex0(iUpdateMode) + ", " + Hex0(bCMDX) + ","

        ' The delay is taken as typed. CellEndEdit has already limited it to 2000.
        Dim iCMDDelay As Integer = CType(dvgProperty.Item(COLINDEX_VALUE, ROWINDEX_MODBUS_DELAY).Value, Integer)
        dvgProperty.Item(COLINDEX_VALUE, ROWINDEX_MODBUS_COMMANSTR).Value = ModbusCMDStr

        Dim u16Len As UInt16
        ' Slots used: bit functions pack 16 bits per slot, so 20 coils take ceil(20 / 16) = 2
        ' slots. Register functions take one slot per register, so a length of 3 takes 3 slots.
        If (bDataWidth = 1) Then
            u16Len = CByte(Math.Ceiling(dvgProperty.Item(COLINDEX_VALUE, ROWINDEX_MODBUS_LEN).Value / 16))
        Else
            u16Len = CType(dvgProperty.Item(COLINDEX_VALUE, ROWINDEX_MODBUS_LEN).Value, Byte)
        End If

        sModCMDInfo(iCMDIndex)._bNetID = CType(ModbusArray(0), Integer)
        sModCMDInfo(iCMDIndex)._bFunctionNo = CType(ModbusArray(1), Byte)
        ' Rebuilding the address from its two bytes gives back the 0–65535 value; for example, 03
        ' and E8 give 1000.
        sModCMDInfo(iCMDIndex)._iModAddr = ModbusArray(2) * &H100 + ModbusArray(3)
        sModCMDInfo(iCMDIndex)._sModbusCMD = ModbusCMDStr
        sModCMDInfo(iCMDIndex)._iLen = CType(dvgProperty.Item(COLINDEX_VALUE, ROWINDEX_MODBUS_LEN).Value, Integer)
        sModCMDInfo(iCMDIndex)._iPDOSizeOfWord = u16Len
        sModCMDInfo(iCMDIndex)._bDataDir = bDataDir
        sModCMDInfo(iCMDIndex)._iUpdateMode = iUpdateMode
        sModCMDInfo(iCMDIndex)._iCMDX = bCMDX
        sModCMDInfo(iCMDIndex)._iCMDDelay = iCMDDelay

        ' Shows the slot this entry would start at once committed.
        dvgProperty.Item(COLINDEX_VALUE, ROWINDEX_ECAT_PDOADDR).Value = sModCMDInfo(iCMDIndex)._iPDOAddr
    End Sub

    Private Sub dvgProperty_CellValueChanged(sender As System.Object, e As System.Windows.Forms.DataGridViewCellEventArgs) Handles dvgProperty.CellValueChanged


    End Sub

    ''' <summary>
    ''' Each position becomes the baud text with a trailing comma for the script header; for
    ''' example, position 3 gives "9600,".
    ''' </summary>
    Private Sub cbxBaud_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles cbxBaud.SelectedIndexChanged
        Select Case cbxBaud.SelectedIndex
            Case 0
                sBaud = "1200" + ","
            Case 1
                sBaud = "2400" + ","
            Case 2
                sBaud = "4800" + ","
            Case 3
                sBaud = "9600" + ","
            Case 4
                sBaud = "14400" + ","
            Case 5
                sBaud = "19200" + ","
            Case 6
                sBaud = "38400" + ","
            Case 7
                sBaud = "57600" + ","
            Case 8
                sBaud = "115200" + ","
        End Select
    End Sub
    ''' <summary>
    ''' Positions 0, 1 and 2 become "N,", "O," and "E,".
    ''' </summary>
    Private Sub cbxParity_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles cbxParity.SelectedIndexChanged
        Select Case cbxParity.SelectedIndex
            Case 0
                sParity = "N" + ","
            Case 1
                sParity = "O" + ","
            Case 2
                sParity = "E" + ","
        End Select
    End Sub
    Private Sub cbxDSize_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles cbxDSize.SelectedIndexChanged
        sDataSize = "8" + ","
    End Sub

    ''' <summary>
    ''' Position 0 gives "1," and position 1 gives "2,".
    ''' </summary>
    Private Sub cbxStopbit_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles cbxStopbit.SelectedIndexChanged
        sStopBit = CType(cbxStopbit.SelectedIndex + 1, String) + ","
    End Sub
    ''' <summary>
    ''' Writes raw text to the console, then blocks the UI thread for u16ConsoleDelayMs so the
    ''' device can keep up. The download sends its script through this in 8-character pieces, so a
    ''' 400-character script at 200 ms takes 50 × 200 ms = 10 s.
    ''' </summary>
    Public Sub SendConsoleCMD(ByVal sCMD As String)
        ECAT2610Console.Write(sCMD)
        Threading.Thread.Sleep(u16ConsoleDelayMs)
        tbxComMessage.SelectionStart = tbxComMessage.Text.Length
        tbxComMessage.ScrollToCaret()
    End Sub

    ''' <summary>
    ''' Starts an empty project. The undo count goes back to 0, so Undo cannot return to any state
    ''' from before the reset.
    ''' </summary>
    Private Sub btnReset_Click(sender As System.Object, e As System.EventArgs) Handles btnReset.Click
        SoftwareInit()
        u16UnDOIndex = 0
    End Sub

    Private Sub btnCreateINI_Click(sender As System.Object, e As System.EventArgs)

    End Sub

    ''' <summary>
    ''' Turns on label editing so PDO nodes can be renamed. The names are exported under TXPDONAME
    ''' and RXPDONAME and become the entry names in the ESI file.
    ''' </summary>
    Private Sub tvPDOInfo_NodeMouseDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeNodeMouseClickEventArgs) Handles tvPDOInfo.NodeMouseDoubleClick
        tvPDOInfo.LabelEdit = True
        tvPDOInfo.SelectedNode.BeginEdit()
    End Sub

    ''' <summary>
    ''' Lets through digits and control keys such as Backspace.
    ''' </summary>
    Private Sub tbxTimeout_KeyPress(sender As System.Object, e As System.Windows.Forms.KeyPressEventArgs) Handles tbxTimeout.KeyPress
        If (Char.IsDigit(e.KeyChar) Or Char.IsControl(e.KeyChar)) Then
            e.Handled = False
        Else
            e.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' Keeps the timeout between 10 and 2550 ms. The download multiplies it by 0.1, so the header
    ''' field stays within 1–255. Clamping runs on every change, so a partial entry below 10 is
    ''' raised to 10 at once.
    ''' </summary>
    Private Sub tbxTimeout_TextChanged(sender As System.Object, e As System.EventArgs) Handles tbxTimeout.TextChanged
        If (Val(tbxTimeout.Text) > 2550) Then
            tbxTimeout.Text = 2550
        End If
        If (Val(tbxTimeout.Text) < 10) Then
            tbxTimeout.Text = 10
        End If

    End Sub

    Private Sub tbxCOMNum_KeyPress(sender As System.Object, e As System.Windows.Forms.KeyPressEventArgs) Handles tbxCOMNum.KeyPress
        If (Char.IsDigit(e.KeyChar) Or Char.IsControl(e.KeyChar)) Then
            e.Handled = False
        Else
            e.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' Keeps the port number between 1 and 255. The connect handler builds the port name as "COM"
    ''' plus this text.
    ''' </summary>
    Private Sub tbxCOMNum_TextChanged(sender As System.Object, e As System.EventArgs) Handles tbxCOMNum.TextChanged
        If (Val(tbxCOMNum.Text) > 255) Then
            tbxCOMNum.Text = 255
        End If
        If (Val(tbxCOMNum.Text) < 1) Then
            tbxCOMNum.Text = 1
        End If
    End Sub


    ''' <summary>
    ''' Checked puts "0" into the second place of the seven-value header group of the download;
    ''' unchecked puts "1".
    ''' </summary>
    Private Sub chkKeepMRTU_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles chkKeepMRTU.CheckedChanged
        If (chkKeepMRTU.Checked = True) Then
            sKeepEnable = "0"
        Else
            sKeepEnable = "1"
        End If
    End Sub
    Private Sub ExitToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles ExitToolStripMenuItem.Click
        If btnConnect.Text = "&Disconnect" Then
            btnConnect_Click(sender, e)
        End If
        End
    End Sub
    ''' <summary>
    ''' Lets the user pick an INI file and loads it through ImportSetting, which replaces the
    ''' current project.
    ''' </summary>
    Private Sub ImportToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles ImportToolStripMenuItem.Click
        Dim ofd As New OpenFileDialog
        Dim INIFILENAME As String
        ofd.CheckFileExists = True
        ofd.Filter = "INI FILES (*.ini)|*.ini"
        ofd.Multiselect = False
        ofd.InitialDirectory = Application.StartupPath
        If ofd.ShowDialog() = Windows.Forms.DialogResult.OK Then
            INIFILENAME = ofd.FileName
            ImportSetting(INIFILENAME)
            ToolStripStatusLabel3.Text = "Import the Project setting from ..." + System.IO.Path.GetFileName(INIFILENAME) + " Successfully"
        End If
    End Sub
    ''' <summary>
    ''' Saves the current project through ExportSetting. An existing file keeps any keys that are
    ''' not written again.
    ''' </summary>
    Private Sub ExportToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles ExportToolStripMenuItem.Click
        Dim sfd As New SaveFileDialog()
        Dim INIFILENAME As String
        sfd.CheckFileExists = False
        sfd.Filter = "ini files (*.ini)|*.ini"
        sfd.InitialDirectory = Application.StartupPath
        sfd.RestoreDirectory = True
        If sfd.ShowDialog() = Windows.Forms.DialogResult.OK Then
            INIFILENAME = sfd.FileName
            ExportSetting(INIFILENAME)
            ToolStripStatusLabel3.Text = "Export the Project setting to ..." + System.IO.Path.GetFileName(INIFILENAME) + " Successfully"
        End If

    End Sub
    ''' <summary>
    ''' Loads a project written by ExportSetting. SoftwareInit first resets the tree, grid and
    ''' counters. The serial settings, command count and timeout are read next. Each command section
    ''' "0" to CMDNUM - 1 then fills sModCMDInfo and adds tree nodes as Add does, advancing the slot
    ''' counters and recounting delay lines. The saved PDOADDR is stored, but nodes are placed by
    ''' the running counters, so section order decides the slots.
    ''' </summary>
    Private Sub ImportSetting(ByVal sFileName As String)
        Dim ModbusCMDINI As String
        Dim KeyName, DefaultVal As String
        Dim nRead As Long
        Dim n, i As Integer
        Dim sContent As String

        SoftwareInit()
        ' Fixed 255-character buffers that the INI reader writes into. Val stops at the first
        ' null, so a short value read after a longer one gives the short value's number.
        ModbusCMDINI = New String(CType(vbNullChar, Char), 255)
        sContent = New String(CType(vbNullChar, Char), 255)
        DefaultVal = ""
        nRead = GetPrivateProfileString("SOFTWARE", "CONSOLE", DefaultVal, ModbusCMDINI, 255, sFileName)
        ' A missing key gives 0 here, and the TextChanged handler of tbxCOMNum raises it to 1.
        tbxCOMNum.Text = Val(ModbusCMDINI)

        'SETTING
        'Baudrate
        KeyName = "BAUDRATE"
        DefaultVal = ""
        nRead = GetPrivateProfileString("SETTING", KeyName, DefaultVal, ModbusCMDINI, 255, sFileName)
        ' Setting the combo indexes raises their handlers, so sBaud, sParity and sStopBit follow
        ' the file.
        cbxBaud.SelectedIndex = Val(ModbusCMDINI)

        'Parity
        KeyName = "PARITY"
        DefaultVal = ""
        nRead = GetPrivateProfileString("SETTING", KeyName, DefaultVal, ModbusCMDINI, 255, sFileName)
        cbxParity.SelectedIndex = Val(ModbusCMDINI)

        'DataSize
        KeyName = "DATASIZE"
        DefaultVal = ""
        nRead = GetPrivateProfileString("SETTING", KeyName, DefaultVal, ModbusCMDINI, 255, sFileName)
        cbxDSize.SelectedIndex = Val(ModbusCMDINI)

        'StopBit
        KeyName = "STOPBIT"
        DefaultVal = ""
        nRead = GetPrivateProfileString("SETTING", KeyName, DefaultVal, ModbusCMDINI, 255, sFileName)
        cbxStopbit.SelectedIndex = Val(ModbusCMDINI)

        'CMDNUM
        KeyName = "CMDNUM"
        DefaultVal = ""
        nRead = GetPrivateProfileString("SETTING", KeyName, DefaultVal, ModbusCMDINI, 255, sFileName)
        ' CMDNUM becomes the committed command count, and the loop below fills entries 0 to CMDNUM
        ' - 1. The pending entry at this index is not rebuilt here; the next edit or Add does
        ' that.
        iCMDIndex = Val(ModbusCMDINI)

        KeyName = "TIMEOUTMS"
        DefaultVal = ""
        nRead = GetPrivateProfileString("SETTING", KeyName, DefaultVal, ModbusCMDINI, 255, sFileName)
        tbxTimeout.Text = Val(ModbusCMDINI)

        For n = 0 To (iCMDIndex - 1) Step 1
            KeyName = CType(n, String)
            DefaultVal = ""
            nRead = GetPrivateProfileString(KeyName, "NETID", DefaultVal, ModbusCMDINI, 255, sFileName)
            sModCMDInfo(n)._bNetID = Val(ModbusCMDINI)

            KeyName = CType(n, String)
            DefaultVal = ""
            nRead = GetPrivateProfileString(KeyName, "FC", DefaultVal, ModbusCMDINI, 255, sFileName)
            sModCMDInfo(n)._bFunctionNo = Val(ModbusCMDINI)

            KeyName = CType(n, String)
            DefaultVal = ""
            nRead = GetPrivateProfileString(KeyName, "ADDRESS", DefaultVal, ModbusCMDINI, 255, sFileName)
            sModCMDInfo(n)._iModAddr = Val(ModbusCMDINI)

            KeyName = CType(n, String)
            DefaultVal = ""
            nRead = GetPrivateProfileString(KeyName, "LEN", DefaultVal, ModbusCMDINI, 255, sFileName)
            sModCMDInfo(n)._iLen = Val(ModbusCMDINI)

            KeyName = CType(n, String)
            DefaultVal = ""
            nRead = GetPrivateProfileString(KeyName, "DATADIR", DefaultVal, ModbusCMDINI, 255, sFileName)
            sModCMDInfo(n)._bDataDir = Val(ModbusCMDINI)

            KeyName = CType(n, String)
            DefaultVal = ""
            nRead = GetPrivateProfileString(KeyName, "PDOADDR", DefaultVal, ModbusCMDINI, 255, sFileName)
            sModCMDInfo(n)._iPDOAddr = Val(ModbusCMDINI)

            KeyName = CType(n, String)
            DefaultVal = ""
            nRead = GetPrivateProfileString(KeyName, "PDOSIZE", DefaultVal, ModbusCMDINI, 255, sFileName)
            sModCMDInfo(n)._iPDOSizeOfWord = Val(ModbusCMDINI)

            KeyName = CType(n, String)
            DefaultVal = ""
            nRead = GetPrivateProfileString(KeyName, "UPDATEMODE", DefaultVal, ModbusCMDINI, 255, sFileName)
            sModCMDInfo(n)._iUpdateMode = Val(ModbusCMDINI)

            KeyName = CType(n, String)
            DefaultVal = ""
            nRead = GetPrivateProfileString(KeyName, "CMDX", DefaultVal, ModbusCMDINI, 255, sFileName)
            sModCMDInfo(n)._iCMDX = Val(ModbusCMDINI)

            KeyName = CType(n, String)
            DefaultVal = ""
            nRead = GetPrivateProfileString(KeyName, "RAW", DefaultVal, ModbusCMDINI, 255, sFileName)
            sModCMDInfo(n)._sModbusCMD = ModbusCMDINI.Replace(vbNullChar, "")

            KeyName = CType(n, String)
            DefaultVal = ""
            nRead = GetPrivateProfileString(KeyName, "CMDDelay", DefaultVal, ModbusCMDINI, 255, sFileName)
            sModCMDInfo(n)._iCMDDelay = Val(ModbusCMDINI)

            ' SoftwareInit set the delay-line total to 0, so it is rebuilt here from the saved
            ' delays through the same rule Add uses.
            iCMDDelayIndex = iCMDDelayIndex + CountDelayLines(sModCMDInfo(n)._iCMDDelay)

            ' A non-zero direction means write, so the command goes under RxPDO. Names are looked
            ' up by slot label, and a missing name falls back to "OUT" or "IN" plus the slot
            ' number in hex.
            If (sModCMDInfo(n)._bDataDir <> 0) Then
                For i = 0 To (sModCMDInfo(n)._iPDOSizeOfWord - 1) Step 1
                    KeyName = "RXPDONAME"
                    DefaultVal = ""
                    nRead = GetPrivateProfileString(KeyName, "OUT" + Hex0(iRXPDOIndex + i), DefaultVal, sContent, 255, sFileName)
                    If sContent.Replace(vbNullChar, "") = "" Then
                        tvPDOInfo.Nodes(0).Nodes(TREE_RXNODE_INDEX).Nodes.Add("OUT" + Hex0(iRXPDOIndex + i))
                    Else
                        tvPDOInfo.Nodes(0).Nodes(TREE_RXNODE_INDEX).Nodes.Add(sContent.Replace(vbNullChar, ""))
                    End If
                    tvPDOInfo.Nodes(0).Nodes(TREE_RXNODE_INDEX).Nodes(iRXPDOIndex + i).Nodes.Add("NET ID=" & sModCMDInfo(n)._bNetID)
                    tvPDOInfo.Nodes(0).Nodes(TREE_RXNODE_INDEX).Nodes(iRXPDOIndex + i).Nodes.Add("Function Code =" & sModCMDInfo(n)._bFunctionNo)
                    tvPDOInfo.Nodes(0).Nodes(TREE_RXNODE_INDEX).Nodes(iRXPDOIndex + i).Nodes.Add("Address =" & sModCMDInfo(n)._iModAddr)
                    tvPDOInfo.Nodes(0).Nodes(TREE_RXNODE_INDEX).Nodes(iRXPDOIndex + i).Nodes.Add("Length =" & sModCMDInfo(n)._iLen)
                    tvPDOInfo.Nodes(0).Nodes(TREE_RXNODE_INDEX).Nodes(iRXPDOIndex + i).Nodes.Add("Update Mode =0x" + Hex0(sModCMDInfo(n)._iUpdateMode))
                    tvPDOInfo.Nodes(0).Nodes(TREE_RXNODE_INDEX).Nodes(iRXPDOIndex + i).Nodes.Add("CMDX =0x" + Hex0(sModCMDInfo(n)._iCMDX))
                    tvPDOInfo.Nodes(0).Nodes(TREE_RXNODE_INDEX).Nodes(iRXPDOIndex + i).Nodes.Add("Raw Data=" + sModCMDInfo(n)._sModbusCMD)
                    tvPDOInfo.Nodes(0).Nodes(TREE_RXNODE_INDEX).Nodes(iRXPDOIndex + i).Nodes.Add("Delay=" & sModCMDInfo(n)._iCMDDelay)
                Next
                iRXPDOIndex = iRXPDOIndex + sModCMDInfo(n)._iPDOSizeOfWord
            Else
                For i = 0 To (sModCMDInfo(n)._iPDOSizeOfWord - 1) Step 1
                    KeyName = "TXPDONAME"
                    DefaultVal = ""
                    nRead = GetPrivateProfileString(KeyName, "IN" + Hex0(iTXPDOIndex + i), DefaultVal, sContent, 255, sFileName)
                    If sContent.Replace(vbNullChar, "") = "" Then
                        tvPDOInfo.Nodes(0).Nodes(TREE_TXNODE_INDEX).Nodes.Add("IN" + Hex0(iTXPDOIndex + i))
                    Else
                        tvPDOInfo.Nodes(0).Nodes(TREE_TXNODE_INDEX).Nodes.Add(sContent.Replace(vbNullChar, ""))
                    End If
                    tvPDOInfo.Nodes(0).Nodes(TREE_TXNODE_INDEX).Nodes(iTXPDOIndex + i).Nodes.Add("NET ID =" & sModCMDInfo(n)._bNetID)
                    tvPDOInfo.Nodes(0).Nodes(TREE_TXNODE_INDEX).Nodes(iTXPDOIndex + i).Nodes.Add("Function Code =" & sModCMDInfo(n)._bFunctionNo)
                    tvPDOInfo.Nodes(0).Nodes(TREE_TXNODE_INDEX).Nodes(iTXPDOIndex + i).Nodes.Add("Address =" & sModCMDInfo(n)._iModAddr)
                    tvPDOInfo.Nodes(0).Nodes(TREE_TXNODE_INDEX).Nodes(iTXPDOIndex + i).Nodes.Add("Length =" & sModCMDInfo(n)._iLen)
                    tvPDOInfo.Nodes(0).Nodes(TREE_TXNODE_INDEX).Nodes(iTXPDOIndex + i).Nodes.Add("Update Mode =0x" + Hex0(sModCMDInfo(n)._iUpdateMode))
                    tvPDOInfo.Nodes(0).Nodes(TREE_TXNODE_INDEX).Nodes(iTXPDOIndex + i).Nodes.Add("CMDX =0x" + Hex0(sModCMDInfo(n)._iCMDX))
                    tvPDOInfo.Nodes(0).Nodes(TREE_TXNODE_INDEX).Nodes(iTXPDOIndex + i).Nodes.Add("Raw Data=" + sModCMDInfo(n)._sModbusCMD)
                    tvPDOInfo.Nodes(0).Nodes(TREE_TXNODE_INDEX).Nodes(iTXPDOIndex + i).Nodes.Add("Delay=" & sModCMDInfo(n)._iCMDDelay)
                Next
                iTXPDOIndex = iTXPDOIndex + sModCMDInfo(n)._iPDOSizeOfWord
            End If
        Next n
    End Sub
    ''' <summary>
    ''' Writes the whole project into an INI file. Section SOFTWARE holds the COM number, and
    ''' SETTING holds the serial combo positions, CMDNUM and the timeout. One section per committed
    ''' command holds its fields, and TXPDONAME and RXPDONAME hold the tree node text of every slot.
    ''' Numbers are passed through the implicit string conversion of the call.
    ''' </summary>
    Private Sub ExportSetting(ByVal sFileName As String)
        Dim KeyName, KeySetting As String
        Dim nWrite As Long
        Dim n, i As Integer
        'Software
        'CONSOLE
        KeyName = "SOFTWARE"
        KeySetting = "CONSOLE"
        nWrite = WritePrivateProfileString(KeyName, KeySetting, tbxCOMNum.Text, sFileName)
        'SETTING
        'Baudrate
        KeyName = "SETTING"
        KeySetting = "BAUDRATE"
        nWrite = WritePrivateProfileString(KeyName, KeySetting, cbxBaud.SelectedIndex, sFileName)
        'Parity
        KeyName = "SETTING"
        KeySetting = "PARITY"
        nWrite = WritePrivateProfileString(KeyName, KeySetting, cbxParity.SelectedIndex, sFileName)
        'DataSize
        KeyName = "SETTING"
        KeySetting = "DATASIZE"
        nWrite = WritePrivateProfileString(KeyName, KeySetting, cbxDSize.SelectedIndex, sFileName)
        'StopBit
        KeyName = "SETTING"
        KeySetting = "STOPBIT"
        nWrite = WritePrivateProfileString(KeyName, KeySetting, cbxStopbit.SelectedIndex, sFileName)
        'CMDNUM
        KeyName = "SETTING"
        KeySetting = "CMDNUM"
        ' Only committed commands are counted, so the pending entry at iCMDIndex is not saved.
        nWrite = WritePrivateProfileString(KeyName, KeySetting, iCMDIndex, sFileName)

        KeyName = "SETTING"
        KeySetting = "TIMEOUTMS"
        nWrite = WritePrivateProfileString(KeyName, KeySetting, tbxTimeout.Text, sFileName)

        For n = 0 To (iCMDIndex - 1) Step 1
            KeyName = CType(n, String)
            KeySetting = "NETID"
            nWrite = WritePrivateProfileString(KeyName, KeySetting, sModCMDInfo(n)._bNetID, sFileName)

            KeyName = CType(n, String)
            KeySetting = "FC"
            nWrite = WritePrivateProfileString(KeyName, KeySetting, sModCMDInfo(n)._bFunctionNo, sFileName)

            KeyName = CType(n, String)
            KeySetting = "ADDRESS"
            nWrite = WritePrivateProfileString(KeyName, KeySetting, sModCMDInfo(n)._iModAddr, sFileName)

            KeyName = CType(n, String)
            KeySetting = "LEN"
            nWrite = WritePrivateProfileString(KeyName, KeySetting, sModCMDInfo(n)._iLen, sFileName)

            KeyName = CType(n, String)
            KeySetting = "DATADIR"
            nWrite = WritePrivateProfileString(KeyName, KeySetting, sModCMDInfo(n)._bDataDir, sFileName)

            KeyName = CType(n, String)
            KeySetting = "PDOADDR"
            nWrite = WritePrivateProfileString(KeyName, KeySetting, sModCMDInfo(n)._iPDOAddr, sFileName)

            KeyName = CType(n, String)
            KeySetting = "PDOSIZE"
            nWrite = WritePrivateProfileString(KeyName, KeySetting, sModCMDInfo(n)._iPDOSizeOfWord, sFileName)

            KeyName = CType(n, String)
            KeySetting = "UPDATEMODE"
            nWrite = WritePrivateProfileString(KeyName, KeySetting, sModCMDInfo(n)._iUpdateMode, sFileName)

            KeyName = CType(n, String)
            KeySetting = "CMDX"
            nWrite = WritePrivateProfileString(KeyName, KeySetting, sModCMDInfo(n)._iCMDX, sFileName)

            KeyName = CType(n, String)
            KeySetting = "RAW"
            nWrite = WritePrivateProfileString(KeyName, KeySetting, sModCMDInfo(n)._sModbusCMD, sFileName)

            KeyName = CType(n, String)
            KeySetting = "CMDDelay"
            nWrite = WritePrivateProfileString(KeyName, KeySetting, sModCMDInfo(n)._iCMDDelay, sFileName)
        Next n

        ' Slot names run from slot 0 and include the two fixed nodes. ImportSetting looks names up
        ' from slot 2 on, so those two are written but not read back.
        For i = 0 To (iTXPDOIndex - 1) Step 1
            KeyName = "TXPDONAME"
            KeySetting = "IN" + Hex0(i)
            nWrite = WritePrivateProfileString(KeyName, KeySetting, tvPDOInfo.Nodes(0).Nodes(TREE_TXNODE_INDEX).Nodes(i).Text, sFileName)
        Next
        For i = 0 To (iRXPDOIndex - 1) Step 1
            KeyName = "RXPDONAME"
            KeySetting = "OUT" + Hex0(i)
            nWrite = WritePrivateProfileString(KeyName, KeySetting, tvPDOInfo.Nodes(0).Nodes(TREE_RXNODE_INDEX).Nodes(i).Text, sFileName)
        Next
    End Sub
    ''' <summary>
    ''' Builds the download script and, after confirmation, sends it. With committed commands, the
    ''' script is a header followed by each command line and its delay lines, shown first in
    ''' formEditCMD. Without commands, the default script is sent directly when the port is open.
    ''' Sending is ERASE, a power-cycle prompt, START, the script in 8-character pieces, then STOP,
    ''' and the menu item stays disabled during the run.
    ''' </summary>
    Private Sub DownloadToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles DownloadToolStripMenuItem.Click
        Dim sTimeoutUnitMs As String = "100"
        Dim i, j, k As Integer
        Dim iDelay As Integer

        DownloadToolStripMenuItem.Enabled = False
        ' Takes the timeout text in milliseconds times 0.1, rounded by CUInt, plus a comma; for
        ' example, 500 gives "50,".
        sTimeoutUnitMs = CUInt(CType(tbxTimeout.Text, Single) * 0.1) & ","

        If (iCMDIndex <> 0) Then
            ToolStripStatusLabel3.Text = "Download user setting start..."
            ToolStripProgressBar1.Value = 0
            ' Header: baud, parity and stop bits, the timeout, three zero fields, the seven-value
            ' group with sKeepEnable in second place, and the total line count. Example: two
            ' commands, one of them with a 350 ms delay, give 2 + 4 = 6.
            sCOMSENDBUF = sBaud + vbCr + sParity + vbCr + sStopBit + vbCr + sTimeoutUnitMs + vbCr + "0," + vbCr + "0," + vbCr + "0," + vbCr + "0 " + sKeepEnable + " 0 0 0 0 0," + vbCr + _
                CType(iCMDIndex + iCMDDelayIndex, String) + "," + vbCr
            For i = 0 To (iCMDIndex - 1) Step 1
                sCOMSENDBUF = sCOMSENDBUF + sModCMDInfo(i)._sModbusCMD + vbCr
                ' A delay of up to 255 ms fits one line whose last byte is the delay in hex, so 50
                ' ms gives "FF 06 00 01 00 32, 02, 00, 00,".
                If (sModCMDInfo(i)._iCMDDelay > 0 And sModCMDInfo(i)._iCMDDelay < 256) Then
                    sCOMSENDBUF = sCOMSENDBUF + "FF 06 00 01 00 " + Hex0(sModCMDInfo(i)._iCMDDelay) + ", 02, 00, 00," + vbCr
                ElseIf (sModCMDInfo(i)._iCMDDelay > 255 And sModCMDInfo(i)._iCMDDelay <= 2000) Then
                    ' Longer delays are split into 100 ms lines (value 64 hex) plus one line for
                    ' any remainder. For example, 350 ms gives 64, 64, 64, 32. The number of lines
                    ' must equal what CountDelayLines counted into iCMDDelayIndex.
                    For iDelay = 0 To (CInt(Math.Floor(sModCMDInfo(i)._iCMDDelay / 100)) - 1) Step 1  'Add 100mS CMD
                        sCOMSENDBUF = sCOMSENDBUF + "FF 06 00 01 00 " + Hex0(100) + ", 02, 00, 00," + vbCr
                    Next
                    If ((sModCMDInfo(i)._iCMDDelay Mod 100) <> 0) Then
                        sCOMSENDBUF = sCOMSENDBUF + "FF 06 00 01 00 " + Hex0(sModCMDInfo(i)._iCMDDelay Mod 100) + ", 02, 00, 00," + vbCr
                    End If
                End If

            Next i
        Else
            ToolStripStatusLabel3.Text = "Download default setting start..."
            ToolStripProgressBar1.Value = 0
            ' The default script carries its own fixed line count of 3, independent of the
            ' counters.
            sCOMSENDBUF = sCOMSENDBUFINIT
        End If

        If (iCMDIndex <> 0) Then
            bPreviewCMDFlag = 0
            ' The preview shows each CR as CRLF so every script line sits on its own line. Its OK
            ' button is enabled only while the port is open.
            formEditCMD.tbxCMDStrCheck.Text = sCOMSENDBUF.Replace(vbCr, vbCrLf)
            formEditCMD.Show()
            If (btnConnect.Text = "&Disconnect") Then
                formEditCMD.btnCMDOK.Enabled = True
            Else
                formEditCMD.btnCMDOK.Enabled = False
            End If
            ' DoEvents keeps the UI running while waiting for the preview to move the flag away
            ' from 0.
            While bPreviewCMDFlag = 0
                Application.DoEvents()
            End While
        Else
            MsgBox("Download the default setting ")
            ' The default script goes out without a preview, so the port state decides at once: a
            ' closed port sets 2 and ends the download, an open one sets 1.
            If (btnConnect.Text = "&Connect") Then
                MsgBox("Fail, Console port can't open")
                bPreviewCMDFlag = 2
                DownloadToolStripMenuItem.Enabled = True
            Else
                bPreviewCMDFlag = 1
            End If
        End If

        If (bPreviewCMDFlag = 1) Then
            ' ERASE goes first. The message box then holds the run until the user has power-cycled
            ' the device, and START opens the transfer.
            SendConsoleCMD("ERASE" + vbCr)

            ToolStripStatusLabel3.Text = "Preparing to download file..."
            ToolStripProgressBar1.Value = 0
            MsgBox("Turn Off/On the Power once again ")

            SendConsoleCMD("START" + vbCr)

            ' The bar counts characters, and each piece sets it to its start offset.
            ToolStripProgressBar1.Maximum = Len(sCOMSENDBUF) - 1
            ToolStripProgressBar1.Minimum = 0
            ' -Int(-x) is the ceiling of x, so a 401-character script gives 51 pieces. Mid returns
            ' a shorter last piece, here 1 character.
            For i = 0 To (-Int(-(Len(sCOMSENDBUF) / 8)) - 1) Step 1  '8 Character
                SendConsoleCMD(Mid(sCOMSENDBUF, (i * 8) + 1, 8))
                ToolStripProgressBar1.Value = i * 8
                Application.DoEvents()
            Next
            ' STOP is written directly, without the pause that SendConsoleCMD adds.
            ECAT2610Console.Write("STOP" + vbCr)
            ToolStripProgressBar1.Value = ToolStripProgressBar1.Maximum
            ToolStripStatusLabel3.Text = "Download setting finish..."
            DownloadToolStripMenuItem.Enabled = True
            MsgBox("Please reboot the ECAT-2610")
            ToolStripProgressBar1.Value = 0
        End If

    End Sub

    ''' <summary>
    ''' Writes an ESI XML file from the embedded template. One TxPdo (index #x1A00, Sm 3) and one
    ''' RxPdo (index #x1600, Sm 2) are appended to the Device element. They hold entries of object
    ''' #x2000 or #x2100 for every counted slot, named after the tree nodes. An odd slot count gets
    ''' one padding slot, and an RxPDO group holding only the fixed slots gets two padding slots
    ''' when delay lines exist. PdoUpload of the CoE element is set to 0, and the file is saved to
    ''' the startup folder.
    ''' </summary>
    Private Sub CreateESIxmlToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles CreateESIxmlToolStripMenuItem.Click
        Dim xmlDocc As XmlDocument = New XmlDocument()
        Dim xmlCoEElem As XmlElement
        Dim i As Integer
        Dim xmlDScrElem, xmlDSurElem, xmlDStbElem, xmlNameSurNode, xmlDTyeElem, xmlDescRoot As XmlElement
        Dim xmlPDOElem, xmlIndexElem, xmlNameElem As XmlElement

        Dim sESITemplate As String = My.Resources.ECAT_2610
        Dim sPDOSize As String = ""
        Dim u8PDOSize As Byte
        Dim u8PDOType As Byte

        ' u8PDOSize is the number of entries per slot and sPDOSize their bit length. Word types
        ' give one 16-bit entry per slot, and byte types give two 8-bit entries named _L and _H.
        ' u8PDOType picks plain data types (UINT or BYTE) or bit-array types (BITARR16 or
        ' BITARR8).
        Select Case cbxPDODataType.SelectedIndex
            Case ESI_PDO_DATATYPE_BYTE
                u8PDOSize = 2
                u8PDOType = 0
                sPDOSize = "8"
            Case ESI_PDO_DATATYPE_WORD
                u8PDOSize = 1
                u8PDOType = 0
                sPDOSize = "16"
            Case ESI_PDO_DATATYPE_BITARR8
                u8PDOSize = 2
                u8PDOType = 1
                sPDOSize = "8"
            Case ESI_PDO_DATATYPE_BITARR16
                u8PDOSize = 1
                u8PDOType = 1
                sPDOSize = "16"
        End Select


        xmlDocc.LoadXml(sESITemplate)
        ' The template must contain this Device path. The new PDO elements are appended after its
        ' existing children.
        xmlDescRoot = xmlDocc.SelectSingleNode("EtherCATInfo/Descriptions/Devices/Device")

        'Create TxPDO Block
        xmlPDOElem = xmlDocc.CreateElement("TxPdo")
        xmlPDOElem.SetAttribute("Fixed", "1")
        xmlPDOElem.SetAttribute("Mandatory", "1")
        xmlPDOElem.SetAttribute("Sm", "3")
        xmlDescRoot.AppendChild(xmlPDOElem)

        xmlIndexElem = xmlDocc.CreateElement("Index")
        xmlIndexElem.InnerText = "#x1A00"
        xmlPDOElem.AppendChild(xmlIndexElem)
        xmlNameElem = xmlDocc.CreateElement("Name")
        xmlNameElem.SetAttribute("LcId", "1033")
        xmlNameElem.InnerText = "TxPdo"
        xmlPDOElem.AppendChild(xmlNameElem)
        ' Entries per slot: word mode uses subindex i + 1, and byte mode uses 2i + 1 and 2i + 2.
        ' Hex adds no padding, so slot 9 in word mode gives "#xA", and slot 3 in byte mode gives
        ' "#x7" and "#x8".
        For i = 0 To (iTXPDOIndex - 1) Step 1

            If (u8PDOSize = 1) Then

                xmlDSurElem = xmlDocc.CreateElement("Entry")

                xmlIndexElem = xmlDocc.CreateElement("Index")
                xmlIndexElem.InnerText = "#x2000"

                xmlDScrElem = xmlDocc.CreateElement("SubIndex")
                xmlDScrElem.InnerText = "#x" + Hex(i + 1)

                xmlDStbElem = xmlDocc.CreateElement("BitLen")
                xmlDStbElem.InnerText = sPDOSize

                xmlNameSurNode = xmlDocc.CreateElement("Name")
                ' The entry name is the node text, so a renamed node shows its new name.
                xmlNameSurNode.InnerText = tvPDOInfo.Nodes(0).Nodes(TREE_TXNODE_INDEX).Nodes(i).Text
                xmlNameSurNode.SetAttribute("LcId", "1033")

                xmlDTyeElem = xmlDocc.CreateElement("DataType")
                If (u8PDOType = 0) Then
                    If (u8PDOSize = 1) Then
                        xmlDTyeElem.InnerText = "UINT"
                    Else
                        xmlDTyeElem.InnerText = "BYTE"
                    End If
                Else
                    If (u8PDOSize = 1) Then
                        xmlDTyeElem.InnerText = "BITARR16"
                    Else
                        xmlDTyeElem.InnerText = "BITARR8"
                    End If
                End If
                xmlDSurElem.AppendChild(xmlIndexElem)
                xmlDSurElem.AppendChild(xmlDScrElem)
                xmlDSurElem.AppendChild(xmlDStbElem)
                xmlDSurElem.AppendChild(xmlNameSurNode)
                xmlDSurElem.AppendChild(xmlDTyeElem)
                xmlPDOElem.AppendChild(xmlDSurElem)
            Else

                xmlDSurElem = xmlDocc.CreateElement("Entry")

                xmlIndexElem = xmlDocc.CreateElement("Index")
                xmlIndexElem.InnerText = "#x2000"

                xmlDScrElem = xmlDocc.CreateElement("SubIndex")
                xmlDScrElem.InnerText = "#x" + Hex(i * u8PDOSize + 0 + 1)

                xmlDStbElem = xmlDocc.CreateElement("BitLen")
                xmlDStbElem.InnerText = sPDOSize

                xmlNameSurNode = xmlDocc.CreateElement("Name")
                ' The _L and _H suffixes mark the two byte entries of one 16-bit slot.
                xmlNameSurNode.InnerText = tvPDOInfo.Nodes(0).Nodes(TREE_TXNODE_INDEX).Nodes(i).Text + "_L"
                xmlNameSurNode.SetAttribute("LcId", "1033")

                xmlDTyeElem = xmlDocc.CreateElement("DataType")
                If (u8PDOType = 0) Then
                    If (u8PDOSize = 1) Then
                        xmlDTyeElem.InnerText = "UINT"
                    Else
                        xmlDTyeElem.InnerText = "BYTE"
                    End If
                Else
                    If (u8PDOSize = 1) Then
                        xmlDTyeElem.InnerText = "BITARR16"
                    Else
                        xmlDTyeElem.InnerText = "BITARR8"
                    End If
                End If
                xmlDSurElem.AppendChild(xmlIndexElem)
                xmlDSurElem.AppendChild(xmlDScrElem)
                xmlDSurElem.AppendChild(xmlDStbElem)
                xmlDSurElem.AppendChild(xmlNameSurNode)
                xmlDSurElem.AppendChild(xmlDTyeElem)
                xmlPDOElem.AppendChild(xmlDSurElem)

                xmlDSurElem = xmlDocc.CreateElement("Entry")

                xmlIndexElem = xmlDocc.CreateElement("Index")
                xmlIndexElem.InnerText = "#x2000"

                xmlDScrElem = xmlDocc.CreateElement("SubIndex")
                xmlDScrElem.InnerText = "#x" + Hex(i * u8PDOSize + 1 + 1)

                xmlDStbElem = xmlDocc.CreateElement("BitLen")
                xmlDStbElem.InnerText = sPDOSize

                xmlNameSurNode = xmlDocc.CreateElement("Name")
                xmlNameSurNode.InnerText = tvPDOInfo.Nodes(0).Nodes(TREE_TXNODE_INDEX).Nodes(i).Text + "_H"
                xmlNameSurNode.SetAttribute("LcId", "1033")

                xmlDTyeElem = xmlDocc.CreateElement("DataType")
                If (u8PDOType = 0) Then
                    If (u8PDOSize = 1) Then
                        xmlDTyeElem.InnerText = "UINT"
                    Else
                        xmlDTyeElem.InnerText = "BYTE"
                    End If
                Else
                    If (u8PDOSize = 1) Then
                        xmlDTyeElem.InnerText = "BITARR16"
                    Else
                        xmlDTyeElem.InnerText = "BITARR8"
                    End If
                End If
                xmlDSurElem.AppendChild(xmlIndexElem)
                xmlDSurElem.AppendChild(xmlDScrElem)
                xmlDSurElem.AppendChild(xmlDStbElem)
                xmlDSurElem.AppendChild(xmlNameSurNode)
                xmlDSurElem.AppendChild(xmlDTyeElem)
                xmlPDOElem.AppendChild(xmlDSurElem)

            End If
        Next i

        'PDO Dummy TXPDO
        If (iTXPDOIndex Mod 2) <> 0 Then

            If (u8PDOSize = 1) Then

                xmlDSurElem = xmlDocc.CreateElement("Entry")

                xmlIndexElem = xmlDocc.CreateElement("Index")
                xmlIndexElem.InnerText = "#x2000"

                xmlDScrElem = xmlDocc.CreateElement("SubIndex")
                xmlDScrElem.InnerText = "#x" + Hex(1 + iTXPDOIndex)

                xmlDStbElem = xmlDocc.CreateElement("BitLen")
                xmlDStbElem.InnerText = sPDOSize

                xmlNameSurNode = xmlDocc.CreateElement("Name")
                xmlNameSurNode.InnerText = "Padding dummy"
                xmlNameSurNode.SetAttribute("LcId", "1033")

                xmlDTyeElem = xmlDocc.CreateElement("DataType")
                If (u8PDOType = 0) Then
                    If (u8PDOSize = 1) Then
                        xmlDTyeElem.InnerText = "UINT"
                    Else
                        xmlDTyeElem.InnerText = "BYTE"
                    End If
                Else
                    If (u8PDOSize = 1) Then
                        xmlDTyeElem.InnerText = "BITARR16"
                    Else
                        xmlDTyeElem.InnerText = "BITARR8"
                    End If
                End If
                xmlDSurElem.AppendChild(xmlIndexElem)
                xmlDSurElem.AppendChild(xmlDScrElem)
                xmlDSurElem.AppendChild(xmlDStbElem)
                xmlDSurElem.AppendChild(xmlNameSurNode)
                xmlDSurElem.AppendChild(xmlDTyeElem)
                xmlPDOElem.AppendChild(xmlDSurElem)
            Else

                xmlDSurElem = xmlDocc.CreateElement("Entry")

                xmlIndexElem = xmlDocc.CreateElement("Index")
                xmlIndexElem.InnerText = "#x2000"

                xmlDScrElem = xmlDocc.CreateElement("SubIndex")
                xmlDScrElem.InnerText = "#x" + Hex(1 + iTXPDOIndex * u8PDOSize + 0)

                xmlDStbElem = xmlDocc.CreateElement("BitLen")
                xmlDStbElem.InnerText = sPDOSize

                xmlNameSurNode = xmlDocc.CreateElement("Name")
                xmlNameSurNode.InnerText = "Padding dummy"
                xmlNameSurNode.SetAttribute("LcId", "1033")

                xmlDTyeElem = xmlDocc.CreateElement("DataType")
                If (u8PDOType = 0) Then
                    If (u8PDOSize = 1) Then
                        xmlDTyeElem.InnerText = "UINT"
                    Else
                        xmlDTyeElem.InnerText = "BYTE"
                    End If
                Else
                    If (u8PDOSize = 1) Then
                        xmlDTyeElem.InnerText = "BITARR16"
                    Else
                        xmlDTyeElem.InnerText = "BITARR8"
                    End If
                End If
                xmlDSurElem.AppendChild(xmlIndexElem)
                xmlDSurElem.AppendChild(xmlDScrElem)
                xmlDSurElem.AppendChild(xmlDStbElem)
                xmlDSurElem.AppendChild(xmlNameSurNode)
                xmlDSurElem.AppendChild(xmlDTyeElem)
                xmlPDOElem.AppendChild(xmlDSurElem)

                xmlDSurElem = xmlDocc.CreateElement("Entry")

                xmlIndexElem = xmlDocc.CreateElement("Index")
                xmlIndexElem.InnerText = "#x2000"

                xmlDScrElem = xmlDocc.CreateElement("SubIndex")
                xmlDScrElem.InnerText = "#x" + Hex(1 + iTXPDOIndex * u8PDOSize + 1)

                xmlDStbElem = xmlDocc.CreateElement("BitLen")
                xmlDStbElem.InnerText = sPDOSize

                xmlNameSurNode = xmlDocc.CreateElement("Name")
                xmlNameSurNode.InnerText = "Padding dummy"
                xmlNameSurNode.SetAttribute("LcId", "1033")

                xmlDTyeElem = xmlDocc.CreateElement("DataType")
                If (u8PDOType = 0) Then
                    If (u8PDOSize = 1) Then
                        xmlDTyeElem.InnerText = "UINT"
                    Else
                        xmlDTyeElem.InnerText = "BYTE"
                    End If
                Else
                    If (u8PDOSize = 1) Then
                        xmlDTyeElem.InnerText = "BITARR16"
                    Else
                        xmlDTyeElem.InnerText = "BITARR8"
                    End If
                End If
                xmlDSurElem.AppendChild(xmlIndexElem)
                xmlDSurElem.AppendChild(xmlDScrElem)
                xmlDSurElem.AppendChild(xmlDStbElem)
                xmlDSurElem.AppendChild(xmlNameSurNode)
                xmlDSurElem.AppendChild(xmlDTyeElem)
                xmlPDOElem.AppendChild(xmlDSurElem)

            End If
        End If

        'CreateRxPDO Block
        xmlPDOElem = xmlDocc.CreateElement("RxPdo")
        xmlPDOElem.SetAttribute("Fixed", "1")
        xmlPDOElem.SetAttribute("Mandatory", "1")
        xmlPDOElem.SetAttribute("Sm", "2")
        xmlDescRoot.AppendChild(xmlPDOElem)

        xmlIndexElem = xmlDocc.CreateElement("Index")
        xmlIndexElem.InnerText = "#x1600"
        xmlPDOElem.AppendChild(xmlIndexElem)
        xmlNameElem = xmlDocc.CreateElement("Name")
        xmlNameElem.SetAttribute("LcId", "1033")
        xmlNameElem.InnerText = "RxPdo"
        xmlPDOElem.AppendChild(xmlNameElem)
        ' Same layout as the TxPdo loop, with object #x2100 and the RxPDO nodes.
        For i = 0 To (iRXPDOIndex - 1) Step 1

            If (u8PDOSize = 1) Then

                xmlDSurElem = xmlDocc.CreateElement("Entry")

                xmlIndexElem = xmlDocc.CreateElement("Index")
                xmlIndexElem.InnerText = "#x2100"

                xmlDScrElem = xmlDocc.CreateElement("SubIndex")
                xmlDScrElem.InnerText = "#x" + Hex(1 + i)

                xmlDStbElem = xmlDocc.CreateElement("BitLen")
                xmlDStbElem.InnerText = sPDOSize

                xmlNameSurNode = xmlDocc.CreateElement("Name")
                xmlNameSurNode.InnerText = tvPDOInfo.Nodes(0).Nodes(TREE_RXNODE_INDEX).Nodes(i).Text
                xmlNameSurNode.SetAttribute("LcId", "1033")

                xmlDTyeElem = xmlDocc.CreateElement("DataType")
                If (u8PDOType = 0) Then
                    If (u8PDOSize = 1) Then
                        xmlDTyeElem.InnerText = "UINT"
                    Else
                        xmlDTyeElem.InnerText = "BYTE"
                    End If
                Else
                    If (u8PDOSize = 1) Then
                        xmlDTyeElem.InnerText = "BITARR16"
                    Else
                        xmlDTyeElem.InnerText = "BITARR8"
                    End If
                End If
                xmlDSurElem.AppendChild(xmlIndexElem)
                xmlDSurElem.AppendChild(xmlDScrElem)
                xmlDSurElem.AppendChild(xmlDStbElem)
                xmlDSurElem.AppendChild(xmlNameSurNode)
                xmlDSurElem.AppendChild(xmlDTyeElem)
                xmlPDOElem.AppendChild(xmlDSurElem)
            Else

                xmlDSurElem = xmlDocc.CreateElement("Entry")

                xmlIndexElem = xmlDocc.CreateElement("Index")
                xmlIndexElem.InnerText = "#x2100"

                xmlDScrElem = xmlDocc.CreateElement("SubIndex")
                xmlDScrElem.InnerText = "#x" + Hex(1 + i * u8PDOSize + 0)

                xmlDStbElem = xmlDocc.CreateElement("BitLen")
                xmlDStbElem.InnerText = sPDOSize

                xmlNameSurNode = xmlDocc.CreateElement("Name")
                xmlNameSurNode.InnerText = tvPDOInfo.Nodes(0).Nodes(TREE_RXNODE_INDEX).Nodes(i).Text + "_L"
                xmlNameSurNode.SetAttribute("LcId", "1033")

                xmlDTyeElem = xmlDocc.CreateElement("DataType")
                If (u8PDOType = 0) Then
                    If (u8PDOSize = 1) Then
                        xmlDTyeElem.InnerText = "UINT"
                    Else
                        xmlDTyeElem.InnerText = "BYTE"
                    End If
                Else
                    If (u8PDOSize = 1) Then
                        xmlDTyeElem.InnerText = "BITARR16"
                    Else
                        xmlDTyeElem.InnerText = "BITARR8"
                    End If
                End If
                xmlDSurElem.AppendChild(xmlIndexElem)
                xmlDSurElem.AppendChild(xmlDScrElem)
                xmlDSurElem.AppendChild(xmlDStbElem)
                xmlDSurElem.AppendChild(xmlNameSurNode)
                xmlDSurElem.AppendChild(xmlDTyeElem)
                xmlPDOElem.AppendChild(xmlDSurElem)

                xmlDSurElem = xmlDocc.CreateElement("Entry")

                xmlIndexElem = xmlDocc.CreateElement("Index")
                xmlIndexElem.InnerText = "#x2100"

                xmlDScrElem = xmlDocc.CreateElement("SubIndex")
                xmlDScrElem.InnerText = "#x" + Hex(1 + i * u8PDOSize + 1)

                xmlDStbElem = xmlDocc.CreateElement("BitLen")
                xmlDStbElem.InnerText = sPDOSize

                xmlNameSurNode = xmlDocc.CreateElement("Name")
                xmlNameSurNode.InnerText = tvPDOInfo.Nodes(0).Nodes(TREE_RXNODE_INDEX).Nodes(i).Text + "_H"
                xmlNameSurNode.SetAttribute("LcId", "1033")

                xmlDTyeElem = xmlDocc.CreateElement("DataType")
                If (u8PDOType = 0) Then
                    If (u8PDOSize = 1) Then
                        xmlDTyeElem.InnerText = "UINT"
                    Else
                        xmlDTyeElem.InnerText = "BYTE"
                    End If
                Else
                    If (u8PDOSize = 1) Then
                        xmlDTyeElem.InnerText = "BITARR16"
                    Else
                        xmlDTyeElem.InnerText = "BITARR8"
                    End If
                End If
                xmlDSurElem.AppendChild(xmlIndexElem)
                xmlDSurElem.AppendChild(xmlDScrElem)
                xmlDSurElem.AppendChild(xmlDStbElem)
                xmlDSurElem.AppendChild(xmlNameSurNode)
                xmlDSurElem.AppendChild(xmlDTyeElem)
                xmlPDOElem.AppendChild(xmlDSurElem)

            End If
        Next i

        'PDO Dumy Rx
        If (iRXPDOIndex Mod 2) <> 0 Then

            ' Padding for an odd RxPDO slot count, built the same way as the TxPDO padding.
            If (u8PDOSize = 1) Then

                xmlDSurElem = xmlDocc.CreateElement("Entry")

                xmlIndexElem = xmlDocc.CreateElement("Index")
                xmlIndexElem.InnerText = "#x2100"

                xmlDScrElem = xmlDocc.CreateElement("SubIndex")
                xmlDScrElem.InnerText = "#x" + Hex(1 + iRXPDOIndex)

                xmlDStbElem = xmlDocc.CreateElement("BitLen")
                xmlDStbElem.InnerText = sPDOSize

                xmlNameSurNode = xmlDocc.CreateElement("Name")
                xmlNameSurNode.InnerText = "Padding dummy"
                xmlNameSurNode.SetAttribute("LcId", "1033")

                xmlDTyeElem = xmlDocc.CreateElement("DataType")
                If (u8PDOType = 0) Then
                    If (u8PDOSize = 1) Then
                        xmlDTyeElem.InnerText = "UINT"
                    Else
                        xmlDTyeElem.InnerText = "BYTE"
                    End If
                Else
                    If (u8PDOSize = 1) Then
                        xmlDTyeElem.InnerText = "BITARR16"
                    Else
                        xmlDTyeElem.InnerText = "BITARR8"
                    End If
                End If
                xmlDSurElem.AppendChild(xmlIndexElem)
                xmlDSurElem.AppendChild(xmlDScrElem)
                xmlDSurElem.AppendChild(xmlDStbElem)
                xmlDSurElem.AppendChild(xmlNameSurNode)
                xmlDSurElem.AppendChild(xmlDTyeElem)
                xmlPDOElem.AppendChild(xmlDSurElem)
            Else

                xmlDSurElem = xmlDocc.CreateElement("Entry")

                xmlIndexElem = xmlDocc.CreateElement("Index")
                xmlIndexElem.InnerText = "#x2100"

                xmlDScrElem = xmlDocc.CreateElement("SubIndex")
                xmlDScrElem.InnerText = "#x" + Hex(1 + iRXPDOIndex * u8PDOSize + 0)

                xmlDStbElem = xmlDocc.CreateElement("BitLen")
                xmlDStbElem.InnerText = sPDOSize

                xmlNameSurNode = xmlDocc.CreateElement("Name")
                xmlNameSurNode.InnerText = "Padding dummy"
                xmlNameSurNode.SetAttribute("LcId", "1033")

                xmlDTyeElem = xmlDocc.CreateElement("DataType")
                If (u8PDOType = 0) Then
                    If (u8PDOSize = 1) Then
                        xmlDTyeElem.InnerText = "UINT"
                    Else
                        xmlDTyeElem.InnerText = "BYTE"
                    End If
                Else
                    If (u8PDOSize = 1) Then
                        xmlDTyeElem.InnerText = "BITARR16"
                    Else
                        xmlDTyeElem.InnerText = "BITARR8"
                    End If
                End If
                xmlDSurElem.AppendChild(xmlIndexElem)
                xmlDSurElem.AppendChild(xmlDScrElem)
                xmlDSurElem.AppendChild(xmlDStbElem)
                xmlDSurElem.AppendChild(xmlNameSurNode)
                xmlDSurElem.AppendChild(xmlDTyeElem)
                xmlPDOElem.AppendChild(xmlDSurElem)

                xmlDSurElem = xmlDocc.CreateElement("Entry")

                xmlIndexElem = xmlDocc.CreateElement("Index")
                xmlIndexElem.InnerText = "#x2100"

                xmlDScrElem = xmlDocc.CreateElement("SubIndex")
                xmlDScrElem.InnerText = "#x" + Hex(1 + iRXPDOIndex * u8PDOSize + 1)

                xmlDStbElem = xmlDocc.CreateElement("BitLen")
                xmlDStbElem.InnerText = sPDOSize

                xmlNameSurNode = xmlDocc.CreateElement("Name")
                xmlNameSurNode.InnerText = "Padding dummy"
                xmlNameSurNode.SetAttribute("LcId", "1033")

                xmlDTyeElem = xmlDocc.CreateElement("DataType")
                If (u8PDOType = 0) Then
                    If (u8PDOSize = 1) Then
                        xmlDTyeElem.InnerText = "UINT"
                    Else
                        xmlDTyeElem.InnerText = "BYTE"
                    End If
                Else
                    If (u8PDOSize = 1) Then
                        xmlDTyeElem.InnerText = "BITARR16"
                    Else
                        xmlDTyeElem.InnerText = "BITARR8"
                    End If
                End If
                xmlDSurElem.AppendChild(xmlIndexElem)
                xmlDSurElem.AppendChild(xmlDScrElem)
                xmlDSurElem.AppendChild(xmlDStbElem)
                xmlDSurElem.AppendChild(xmlNameSurNode)
                xmlDSurElem.AppendChild(xmlDTyeElem)
                xmlPDOElem.AppendChild(xmlDSurElem)

            End If
        End If

        ' Applies when there are no RxPDO commands (only the two fixed slots) but at least one
        ' delay line. Two extra 16-bit "(DBP)" slots are added after the fixed ones: subindexes 3
        ' and 4 as UINT in word mode, 5 to 8 as BYTE in byte mode.
        If (iRXPDOIndex = 2 And iCMDDelayIndex > 0) Then
            If (u8PDOSize = 1) Then

                xmlDSurElem = xmlDocc.CreateElement("Entry")

                xmlIndexElem = xmlDocc.CreateElement("Index")
                xmlIndexElem.InnerText = "#x2100"

                xmlDScrElem = xmlDocc.CreateElement("SubIndex")
                xmlDScrElem.InnerText = "#x" + Hex(1 + iRXPDOIndex + 0)

                xmlDStbElem = xmlDocc.CreateElement("BitLen")
                xmlDStbElem.InnerText = sPDOSize

                xmlNameSurNode = xmlDocc.CreateElement("Name")
                xmlNameSurNode.InnerText = "Padding dummy(DBP)"
                xmlNameSurNode.SetAttribute("LcId", "1033")

                xmlDTyeElem = xmlDocc.CreateElement("DataType")
                xmlDTyeElem.InnerText = "UINT"
                xmlDSurElem.AppendChild(xmlIndexElem)
                xmlDSurElem.AppendChild(xmlDScrElem)
                xmlDSurElem.AppendChild(xmlDStbElem)
                xmlDSurElem.AppendChild(xmlNameSurNode)
                xmlDSurElem.AppendChild(xmlDTyeElem)
                xmlPDOElem.AppendChild(xmlDSurElem)

                xmlDSurElem = xmlDocc.CreateElement("Entry")

                xmlIndexElem = xmlDocc.CreateElement("Index")
                xmlIndexElem.InnerText = "#x2100"

                xmlDScrElem = xmlDocc.CreateElement("SubIndex")
                xmlDScrElem.InnerText = "#x" + Hex(1 + iRXPDOIndex + 1)

                xmlDStbElem = xmlDocc.CreateElement("BitLen")
                xmlDStbElem.InnerText = sPDOSize

                xmlNameSurNode = xmlDocc.CreateElement("Name")
                xmlNameSurNode.InnerText = "Padding dummy(DBP)"
                xmlNameSurNode.SetAttribute("LcId", "1033")

                xmlDTyeElem = xmlDocc.CreateElement("DataType")
                xmlDTyeElem.InnerText = "UINT"
                xmlDSurElem.AppendChild(xmlIndexElem)
                xmlDSurElem.AppendChild(xmlDScrElem)
                xmlDSurElem.AppendChild(xmlDStbElem)
                xmlDSurElem.AppendChild(xmlNameSurNode)
                xmlDSurElem.AppendChild(xmlDTyeElem)

                xmlPDOElem.AppendChild(xmlDSurElem)

            Else
                xmlDSurElem = xmlDocc.CreateElement("Entry")

                xmlIndexElem = xmlDocc.CreateElement("Index")
                xmlIndexElem.InnerText = "#x2100"

                xmlDScrElem = xmlDocc.CreateElement("SubIndex")
                xmlDScrElem.InnerText = "#x" + Hex(1 + iRXPDOIndex * u8PDOSize + 0)

                xmlDStbElem = xmlDocc.CreateElement("BitLen")
                xmlDStbElem.InnerText = sPDOSize

                xmlNameSurNode = xmlDocc.CreateElement("Name")
                xmlNameSurNode.InnerText = "Padding dummy(DBP)"
                xmlNameSurNode.SetAttribute("LcId", "1033")

                xmlDTyeElem = xmlDocc.CreateElement("DataType")
                xmlDTyeElem.InnerText = "BYTE"
                xmlDSurElem.AppendChild(xmlIndexElem)
                xmlDSurElem.AppendChild(xmlDScrElem)
                xmlDSurElem.AppendChild(xmlDStbElem)
                xmlDSurElem.AppendChild(xmlNameSurNode)
                xmlDSurElem.AppendChild(xmlDTyeElem)
                xmlPDOElem.AppendChild(xmlDSurElem)

                xmlDSurElem = xmlDocc.CreateElement("Entry")

                xmlIndexElem = xmlDocc.CreateElement("Index")
                xmlIndexElem.InnerText = "#x2100"

                xmlDScrElem = xmlDocc.CreateElement("SubIndex")
                xmlDScrElem.InnerText = "#x" + Hex(1 + iRXPDOIndex * u8PDOSize + 1)

                xmlDStbElem = xmlDocc.CreateElement("BitLen")
                xmlDStbElem.InnerText = sPDOSize

                xmlNameSurNode = xmlDocc.CreateElement("Name")
                xmlNameSurNode.InnerText = "Padding dummy(DBP)"
                xmlNameSurNode.SetAttribute("LcId", "1033")

                xmlDTyeElem = xmlDocc.CreateElement("DataType")
                xmlDTyeElem.InnerText = "BYTE"
                xmlDSurElem.AppendChild(xmlIndexElem)
                xmlDSurElem.AppendChild(xmlDScrElem)
                xmlDSurElem.AppendChild(xmlDStbElem)
                xmlDSurElem.AppendChild(xmlNameSurNode)
                xmlDSurElem.AppendChild(xmlDTyeElem)
                xmlPDOElem.AppendChild(xmlDSurElem)

                xmlDSurElem = xmlDocc.CreateElement("Entry")

                xmlIndexElem = xmlDocc.CreateElement("Index")
                xmlIndexElem.InnerText = "#x2100"

                xmlDScrElem = xmlDocc.CreateElement("SubIndex")
                xmlDScrElem.InnerText = "#x" + Hex(1 + (iRXPDOIndex + 1) * u8PDOSize + 0)

                xmlDStbElem = xmlDocc.CreateElement("BitLen")
                xmlDStbElem.InnerText = sPDOSize

                xmlNameSurNode = xmlDocc.CreateElement("Name")
                xmlNameSurNode.InnerText = "Padding dummy(DBP)"
                xmlNameSurNode.SetAttribute("LcId", "1033")

                xmlDTyeElem = xmlDocc.CreateElement("DataType")
                xmlDTyeElem.InnerText = "BYTE"
                xmlDSurElem.AppendChild(xmlIndexElem)
                xmlDSurElem.AppendChild(xmlDScrElem)
                xmlDSurElem.AppendChild(xmlDStbElem)
                xmlDSurElem.AppendChild(xmlNameSurNode)
                xmlDSurElem.AppendChild(xmlDTyeElem)
                xmlPDOElem.AppendChild(xmlDSurElem)

                xmlDSurElem = xmlDocc.CreateElement("Entry")

                xmlIndexElem = xmlDocc.CreateElement("Index")
                xmlIndexElem.InnerText = "#x2100"

                xmlDScrElem = xmlDocc.CreateElement("SubIndex")
                xmlDScrElem.InnerText = "#x" + Hex(1 + (iRXPDOIndex + 1) * u8PDOSize + 1)

                xmlDStbElem = xmlDocc.CreateElement("BitLen")
                xmlDStbElem.InnerText = sPDOSize

                xmlNameSurNode = xmlDocc.CreateElement("Name")
                xmlNameSurNode.InnerText = "Padding dummy(DBP)"
                xmlNameSurNode.SetAttribute("LcId", "1033")

                xmlDTyeElem = xmlDocc.CreateElement("DataType")
                xmlDTyeElem.InnerText = "BYTE"
                xmlDSurElem.AppendChild(xmlIndexElem)
                xmlDSurElem.AppendChild(xmlDScrElem)
                xmlDSurElem.AppendChild(xmlDStbElem)
                xmlDSurElem.AppendChild(xmlNameSurNode)
                xmlDSurElem.AppendChild(xmlDTyeElem)
                xmlPDOElem.AppendChild(xmlDSurElem)
            End If
        End If


        ' The template must contain Mailbox/CoE with a PdoUpload attribute; otherwise the lookup
        ' or the attribute access fails with a null reference.
        xmlCoEElem = xmlDocc.SelectSingleNode("EtherCATInfo/Descriptions/Devices/Device/Mailbox/CoE")
        xmlCoEElem.Attributes("PdoUpload").Value = "0"
        ' The output name is fixed, so each run replaces the previous file in the startup folder.
        xmlDocc.Save(Application.StartupPath + "\" + "ECAT-2610-new.xml")
        ToolStripStatusLabel3.Text = "Generate the ESI file to ...\ECAT-2610-new.xml Successfully"
    End Sub

    ''' <summary>
    ''' Counts the lines of the console box and, above 999, removes the first line. Assigning the
    ''' shorter text raises TextChanged again, which calls this again, so lines are removed one at a
    ''' time until 999 remain. The removal always works on tbxComMessage, the only box passed in
    ''' here.
    ''' </summary>
    Private Function CountLinesTextbox(ByVal tbxText As System.Windows.Forms.TextBox) As Long
        Dim nLines As Integer
        For Each line As String In tbxText.Lines
            nLines += 1
        Next
        ReadCount = ReadCount + 1
        If (nLines > 999) Then
            ' Environment.NewLine.Count counts its characters, 2 on Windows, so the kept text
            ' starts just after the first line break.
            tbxComMessage.Text = tbxComMessage.Text.Substring(tbxComMessage.Text.IndexOf(Environment.NewLine) + Environment.NewLine.Count)
        End If
        Return nLines
    End Function

    Private Sub tbxComMessage_TextChanged(sender As System.Object, e As System.EventArgs) Handles tbxComMessage.TextChanged
        CountLinesTextbox(tbxComMessage)
    End Sub
    ''' <summary>
    ''' Returns to the state before the last Add. With two snapshots taken the count is 2, so "Undo
    ''' 1" is loaded, which was written just before the second Add. ImportSetting resets the grid to
    ''' its defaults, so the grid does not show the undone command. The button hides once no
    ''' snapshot is left.
    ''' </summary>
    Private Sub btnUNDOCMD_Click(sender As System.Object, e As System.EventArgs) Handles btnUNDOCMD.Click
        Dim UnDOFileName As String

        UnDOFileName = sUnDOFolderPath + "\" + "Undo" + Str(u16UnDOIndex - 1)
        If (IO.File.Exists(UnDOFileName)) Then
            ImportSetting(UnDOFileName)
            u16UnDOIndex = u16UnDOIndex - 1
        End If
        If (u16UnDOIndex = 0) Then
            btnUNDOCMD.Visible = False
        End If
    End Sub

    Private Sub tbxCOMDelay_TextChanged(sender As System.Object, e As System.EventArgs) Handles tbxCOMDelay.TextChanged

        ' Sets the pause after each console write. Text that is not a number gives 0, so writes
        ' are then sent without a pause.
        u16ConsoleDelayMs = Val(tbxCOMDelay.Text)

    End Sub
End Class
