' Holds one 2560-byte key-mapping image and moves it between a stream and memory in a fixed field
' order. The constructor sizes every array, creates the nested header, control block and scan code
' entry objects, and fills two name tables. Load reads the header, the control block, four
' 160-byte layer matrices, 256 six-byte scan code entries and the trailing tables in that order,
' then rebuilds the key names. Save writes the same fields in the same order, so a saved image
' reloads field for field. CompareTo tests two images for equality, and the matrix helpers clear
' or copy whole layers in place.
Imports System.IO


''' <summary>
''' Implements IComparable only so that two images can be tested for equality through CompareTo; it
''' does not give them a sort order.
''' </summary>
Public Class CFormatAB
   Implements IComparable

#Region "  FormatAB structure definition"

   'Constants
   Public Const conFileSize As Integer = 2560                                       '2.5KB
   ''' <summary>
   ''' Value held in Header.FormatID, the first byte that Load reads and Save writes.
   ''' </summary>
   Public Const conFormatID As Integer = &HAB
   ''' <summary>
   ''' Each layer takes 160 bytes, so the four matrices take 640 of the 2560 bytes and start at
   ''' offset 96.
   ''' </summary>
   Public Const conMatrixSize As Integer = 160                                      '160 bytes
   ''' <summary>
   ''' The header block is 1 + 7 + 20 + 8 + 1 + 1 + 2 = 40 bytes: FormatID, Reserved0, MfrData,
   ''' Reserved1, the two debounce bytes and Reserved2.
   ''' </summary>
   Public Const conHeaderReserved0ByteNum As Integer = 7
   Public Const conMfrDataByteNum As Integer = 20
   Public Const conHeaderReserved1ByteNum As Integer = 8
   Public Const conHeaderReserved2ByteNum As Integer = 2
   ''' <summary>
   ''' The SCO and PWM tables are 16 bytes each inside the control block, which totals 56 bytes once
   ''' the single bytes, the two-byte PWMAutoOffTime and both reserved runs are counted.
   ''' </summary>
   Public Const conSCOStateTableSize As Integer = 16
   Public Const conPWMLevelTableSize As Integer = 16
   ''' <summary>
   ''' These two are typed Byte, unlike the other constants, but they are used in the same way, as
   ''' ReDim sizes and loop bounds.
   ''' </summary>
   Public Const conSFuncControlReserved0ByteNum As Byte = 2
   Public Const conSFuncControlReserved1ByteNum As Byte = 6
   ''' <summary>
   ''' With 6 bytes per entry, the 256 entries occupy 1536 bytes, from offset 736 to 2271.
   ''' </summary>
   Public Const conScanCodeTableSize As Integer = 256
   Public Const conPS2Set3KeyTypeTableSize As Integer = 18
   ''' <summary>
   ''' The two external tables together take 136 + 96 = 232 bytes, following the two 18-byte key
   ''' type tables.
   ''' </summary>
   Public Const conExtPS2CodeToSKeySize As Integer = 136
   Public Const conExtPS2E0CodeToSKeySize As Integer = 96
   ''' <summary>
   ''' The 20 unused bytes close the image: 40 + 56 + 640 + 1536 + 36 + 232 + 20 = 2560, which
   ''' equals conFileSize.
   ''' </summary>
   Public Const conUnusedByteNum As Integer = 20
   ''' <summary>
   ''' Equals conScanCodeTableSize at 256. It sizes SKKeyName and is the loop bound CompareTo uses
   ''' over ScanCodeTable, so the two constants must stay equal.
   ''' </summary>
   Public Const conSKKeyNum As Integer = 256
   ''' <summary>
   ''' SKFuncName gets 73 slots, indexed 0 to 72, all filled by GenerateFuncName.
   ''' </summary>
   Public Const conSKFuncNum As Integer = 73

   'File
   Public Header As CHeader                                                         'Quick load header
   ''' <summary>
   ''' The constructor creates this object once. Load then overwrites its fields rather than
   ''' replacing the object.
   ''' </summary>
   Public SFuncControl As CSFuncControl                                             'SFuncControl
   ''' <summary>
   ''' The clear and copy helpers index 0 to conMatrixSize - 1 on every layer, so each layer array
   ''' must hold at least 160 bytes.
   ''' </summary>
   Public Matrix0 As Byte()                                                         'Matrix array for bottom layer
   Public Matrix1 As Byte()                                                         'Matrix array for layer 1
   Public Matrix2 As Byte()                                                         'Matrix array for layer 2
   Public Matrix3 As Byte()                                                         'Matrix array for top layer
   ''' <summary>
   ''' The constructor creates these entries, and Load writes into them in place. Every slot must
   ''' therefore hold an object before Load runs.
   ''' </summary>
   Public ScanCodeTable As CScanCodeEntry()                                         'Scan Code Table
   Public PS2Set3KeyTypeTypematic As Byte()                                         'PS2Set3KeyType Typematic
   Public PS2Set3KeyTypeMakeOnly As Byte()                                          'PS2Set3KeyType Make Only
   Public ExtPS2CodeToSKey As Byte()                                                'ExtPS2CodeToSKey
   Public ExtPS2E0CodeToSKey As Byte()                                              'ExtPS2E0CodeToSKey
   Public Unused As Byte()                                                          'Unused

#End Region

#Region "  User defined variable"
   'SK key name
   Public SKKeyName As String()                                                     'SK Key name string array
   ''' <summary>
   ''' Filled only by the constructor. Load does not rebuild it.
   ''' </summary>
   Public SKFuncName As String()                                                    'SK Func name string array
   ''' <summary>
   ''' GenerateSKKeyName sets this to False, so construction and every Load clear it. The code in
   ''' this class never sets it to True.
   ''' </summary>
   Public IsSKKeyModified As Boolean                                                'For tracking whether the SK key is modified
#End Region

#Region "  Initialization & Automatic variable set/get/reset"

   ''' <summary>
   ''' Allocation must finish before Load or Save runs, because both read and write the header and
   ''' control objects and the scan code entries without creating them.
   ''' </summary>
   Sub New()
      '
      'Matrix
      '
      ReDim Matrix0(conMatrixSize - 1)
      ReDim Matrix1(conMatrixSize - 1)
      ReDim Matrix2(conMatrixSize - 1)
      ReDim Matrix3(conMatrixSize - 1)

      '
      'Scan Code Table
      '
      Dim i As Integer
      ' Each slot gets its own entry object, because Load assigns to the fields of
      ' ScanCodeTable(i). A slot left as Nothing would raise NullReferenceException there.
      ReDim ScanCodeTable(conScanCodeTableSize - 1)
      For i = 0 To conScanCodeTableSize - 1
         ScanCodeTable(i) = New CScanCodeEntry()
      Next

      '
      'PS2 Set3 Key types table
      '
      ReDim PS2Set3KeyTypeTypematic(conPS2Set3KeyTypeTableSize - 1)
      ReDim PS2Set3KeyTypeMakeOnly(conPS2Set3KeyTypeTableSize - 1)

      '
      'External PS2 to SKey
      '
      ReDim ExtPS2CodeToSKey(conExtPS2CodeToSKeySize - 1)
      ReDim ExtPS2E0CodeToSKey(conExtPS2E0CodeToSKeySize - 1)


      '
      'Unused
      '
      ReDim Unused(conUnusedByteNum - 1)

      'SK key name initialization
      ReDim SKKeyName(conSKKeyNum - 1)
      ' Runs after the ReDim above, because GenerateSKKeyName writes all 256 slots by index.
      GenerateSKKeyName()

      'SK key function initialization
      ReDim SKFuncName(conSKFuncNum - 1)
      ' Runs after SKFuncName is sized to 73, because GenerateFuncName writes indices 0 to 72.
      GenerateFuncName()

      '
      'Header object
      '
      Header = New CHeader()

      '
      'SFuncControl object
      '
      SFuncControl = New CSFuncControl()
   End Sub

   '
   'Matrix
   '
   Public Sub ClearMatrix0()
      ' Zeroes the existing array in place, so any other reference to the same Matrix0 array sees
      ' the cleared bytes.
      Dim i As Integer

      For i = 0 To conMatrixSize - 1
         Matrix0(i) = 0
      Next
   End Sub

   Public Sub ClearMatrix1()
      Dim i As Integer

      For i = 0 To conMatrixSize - 1
         Matrix1(i) = 0
      Next
   End Sub

   Public Sub ClearMatrix2()
      Dim i As Integer

      For i = 0 To conMatrixSize - 1
         Matrix2(i) = 0
      Next
   End Sub

   Public Sub ClearMatrix3()
      Dim i As Integer

      For i = 0 To conMatrixSize - 1
         Matrix3(i) = 0
      Next
   End Sub

   ''' <summary>
   ''' Copies byte values rather than the array reference, so later edits to Matrix0 leave Matrix1
   ''' unchanged.
   ''' </summary>
   Public Sub CopyMatrix0To1()
      Dim i As Integer

      For i = 0 To conMatrixSize - 1
         Matrix1(i) = Matrix0(i)
      Next
   End Sub

   ''' <summary>
   ''' Same element-wise copy as CopyMatrix0To1, with Matrix2 as the target.
   ''' </summary>
   Public Sub CopyMatrix0To2()
      Dim i As Integer

      For i = 0 To conMatrixSize - 1
         Matrix2(i) = Matrix0(i)
      Next
   End Sub

   ''' <summary>
   ''' Same element-wise copy, overwriting all 160 bytes of Matrix3 with Matrix0.
   ''' </summary>
   Public Sub CopyMatrix0To3()
      Dim i As Integer

      For i = 0 To conMatrixSize - 1
         Matrix3(i) = Matrix0(i)
      Next
   End Sub

   ''' <summary>
   ''' Copies layer 2 into layer 3 by value, leaving Matrix0 and Matrix1 untouched.
   ''' </summary>
   Public Sub CopyMatrix2To3()
      Dim i As Integer

      For i = 0 To conMatrixSize - 1
         Matrix3(i) = Matrix2(i)
      Next
   End Sub

#End Region

#Region "  Member Function"

   ''' <summary>
   ''' Walks the fields in file order and returns 1 at the first difference found, or 0 when every
   ''' compared byte matches. It never returns a negative value, so callers can only tell equal from
   ''' not equal. SKKeyName, SKFuncName and IsSKKeyModified take no part in the comparison.
   ''' </summary>
   Public Function CompareTo(ByVal obj As Object) As Integer Implements System.IComparable.CompareTo
      Dim i As Integer
      ' CType raises InvalidCastException when obj is not a CFormatAB. When obj is Nothing, the
      ' first field access raises NullReferenceException.
      Dim CFormatAB2 As CFormatAB = CType(obj, CFormatAB)
      ' Stays 0 and is returned when none of the checks below finds a difference.
      CompareTo = 0

      'Header duplication checking
      If (Me.Header.FormatID <> CFormatAB2.Header.FormatID) Then
         Return 1
      End If
      For i = 0 To conHeaderReserved0ByteNum - 1
         If (Me.Header.Reserved0(i) <> CFormatAB2.Header.Reserved0(i)) Then
            Return 1
         End If
      Next
      For i = 0 To conMfrDataByteNum - 1
         If (Me.Header.MfrData(i) <> CFormatAB2.Header.MfrData(i)) Then
            Return 1
         End If
      Next
      For i = 0 To conHeaderReserved1ByteNum - 1
         If (Me.Header.Reserved1(i) <> CFormatAB2.Header.Reserved1(i)) Then
            Return 1
         End If
      Next
      ' Example: images that differ only in DebounceDownTime, such as 5 against 6, pass every
      ' byte-array check above and return 1 here.
      If (Me.Header.DebounceDownTime <> CFormatAB2.Header.DebounceDownTime) Then
         Return 1
      End If
      If (Me.Header.DebounceUpTime <> CFormatAB2.Header.DebounceUpTime) Then
         Return 1
      End If
      For i = 0 To conHeaderReserved2ByteNum - 1
         If (Me.Header.Reserved2(i) <> CFormatAB2.Header.Reserved2(i)) Then
            Return 1
         End If
      Next

      'SFuncControl duplication checking
      If (Me.SFuncControl.LFnMode <> CFormatAB2.SFuncControl.LFnMode) Or (Me.SFuncControl.RFnMode <> CFormatAB2.SFuncControl.RFnMode) Then
         Return 1
      End If
      If (Me.SFuncControl.GPOPowerOnState <> CFormatAB2.SFuncControl.GPOPowerOnState) Or (Me.SFuncControl.GPOConfig0 <> CFormatAB2.SFuncControl.GPOConfig0) Or (Me.SFuncControl.GPOConfig1 <> CFormatAB2.SFuncControl.GPOConfig1) Then
         Return 1
      End If
      If (Me.SFuncControl.SCOStateNum <> CFormatAB2.SFuncControl.SCOStateNum) Or (Me.SFuncControl.SCOPowerOnState <> CFormatAB2.SFuncControl.SCOPowerOnState) Or (Me.SFuncControl.SCOGPOMask <> CFormatAB2.SFuncControl.SCOGPOMask) Then
         Return 1
      End If
      For i = 0 To conSCOStateTableSize - 1
         If (Me.SFuncControl.SCOStateTable(i) <> CFormatAB2.SFuncControl.SCOStateTable(i)) Then
            Return 1
         End If
      Next
      ' PWMAutoOffTime is a UInt16 and is compared as one 16-bit value, so either of its two
      ' stored bytes can cause a mismatch.
      If (Me.SFuncControl.PWMPeriod <> CFormatAB2.SFuncControl.PWMPeriod) Or (Me.SFuncControl.PWMLevelNum <> CFormatAB2.SFuncControl.PWMLevelNum) Or (Me.SFuncControl.PWMPowerOnLevel <> CFormatAB2.SFuncControl.PWMPowerOnLevel) Or (Me.SFuncControl.PWMAutoOffTime <> CFormatAB2.SFuncControl.PWMAutoOffTime) Then
         Return 1
      End If
      For i = 0 To conPWMLevelTableSize - 1
         If (Me.SFuncControl.PWMLevelTable(i) <> CFormatAB2.SFuncControl.PWMLevelTable(i)) Then
            Return 1
         End If
      Next
      If (Me.SFuncControl.LEDInverted <> CFormatAB2.SFuncControl.LEDInverted) Then
         Return 1
      End If
      For i = 0 To conSFuncControlReserved0ByteNum - 1
         If (Me.SFuncControl.Reserved0(i) <> CFormatAB2.SFuncControl.Reserved0(i)) Then
            Return 1
         End If
      Next
      If (Me.SFuncControl.SuspendControl <> CFormatAB2.SFuncControl.SuspendControl) Then
         Return 1
      End If
      If (Me.SFuncControl.EmergencyLEDAutoOffTime <> CFormatAB2.SFuncControl.EmergencyLEDAutoOffTime) Then
         Return 1
      End If
      For i = 0 To conSFuncControlReserved1ByteNum - 1
         If (Me.SFuncControl.Reserved1(i) <> CFormatAB2.SFuncControl.Reserved1(i)) Then
            Return 1
         End If
      Next

      'Matrix0~Matrix3 duplication checking
      For i = 0 To conMatrixSize - 1
         If (Me.Matrix0(i) <> CFormatAB2.Matrix0(i)) Then
            Return 1
         End If
      Next
      For i = 0 To conMatrixSize - 1
         If (Me.Matrix1(i) <> CFormatAB2.Matrix1(i)) Then
            Return 1
         End If
      Next
      For i = 0 To conMatrixSize - 1
         If (Me.Matrix2(i) <> CFormatAB2.Matrix2(i)) Then
            Return 1
         End If
      Next
      For i = 0 To conMatrixSize - 1
         If (Me.Matrix3(i) <> CFormatAB2.Matrix3(i)) Then
            Return 1
         End If
      Next

      'SK Table duplication checking
      For i = 0 To conSKKeyNum - 1
         ' All six bytes of each entry are compared. Example: two images whose entry 10 differs
         ' only in PS2Set2Code return 1 at i = 10.
         If (Me.ScanCodeTable(i).Flag <> CFormatAB2.ScanCodeTable(i).Flag) Or (Me.ScanCodeTable(i).USBCode1 <> CFormatAB2.ScanCodeTable(i).USBCode1) Or (Me.ScanCodeTable(i).USBCode0 <> CFormatAB2.ScanCodeTable(i).USBCode0) Or (Me.ScanCodeTable(i).PS2Set1Code <> CFormatAB2.ScanCodeTable(i).PS2Set1Code) Or (Me.ScanCodeTable(i).PS2Set2Code <> CFormatAB2.ScanCodeTable(i).PS2Set2Code) Or (Me.ScanCodeTable(i).PS2Set3Code <> CFormatAB2.ScanCodeTable(i).PS2Set3Code) Then
            Return 1
         End If
      Next

      'PS2Set3KeyType duplication checking
      For i = 0 To conPS2Set3KeyTypeTableSize - 1
         If (Me.PS2Set3KeyTypeTypematic(i) <> CFormatAB2.PS2Set3KeyTypeTypematic(i)) Then
            Return 1
         End If
      Next
      For i = 0 To conPS2Set3KeyTypeTableSize - 1
         If (Me.PS2Set3KeyTypeMakeOnly(i) <> CFormatAB2.PS2Set3KeyTypeMakeOnly(i)) Then
            Return 1
         End If
      Next

      'ExtPS2CodeToSKey duplication checking
      For i = 0 To conExtPS2CodeToSKeySize - 1
         If (Me.ExtPS2CodeToSKey(i) <> CFormatAB2.ExtPS2CodeToSKey(i)) Then
            Return 1
         End If
      Next

      'ExtPS2E0CodeToSKey duplication checking
      For i = 0 To conExtPS2E0CodeToSKeySize - 1
         If (Me.ExtPS2E0CodeToSKey(i) <> CFormatAB2.ExtPS2E0CodeToSKey(i)) Then
            Return 1
         End If
      Next

      'Unused duplication checking
      For i = 0 To conUnusedByteNum - 1
         If (Me.Unused(i) <> CFormatAB2.Unused(i)) Then
            Return 1
         End If
      Next

   End Function

   ''' <summary>
   ''' Reads one image sequentially from the stream's current position, in exactly the order Save
   ''' writes it. Array fields are replaced by the arrays ReadBytes returns. ScanCodeTable entries
   ''' are filled in place.
   ''' </summary>
   Public Sub Load(ByVal dataStream As Stream)
      Dim i As Integer
      Dim retData(1) As Byte
      If dataStream.Length < conFileSize Then
      End If
      ' The reader consumes bytes from dataStream's current position onward, so a caller holding
      ' several images must position the stream at the start of the wanted one.
      Dim binReader As New BinaryReader(dataStream)

      'Header
      Header.FormatID = binReader.ReadByte()

      If Header.FormatID = CFormatAB.conFormatID Then
         'Do nothing
      End If

      ' ReadBytes returns a new array, replacing the one allocated in the CHeader constructor. If
      ' the stream ends early, ReadBytes returns a shorter array and ReadByte raises
      ' EndOfStreamException.
      Header.Reserved0 = binReader.ReadBytes(conHeaderReserved0ByteNum)
      Header.MfrData = binReader.ReadBytes(conMfrDataByteNum)
      Header.Reserved1 = binReader.ReadBytes(conHeaderReserved1ByteNum)
      Header.DebounceDownTime = binReader.ReadByte()
      Header.DebounceUpTime = binReader.ReadByte()
      Header.Reserved2 = binReader.ReadBytes(conHeaderReserved2ByteNum)

      'SFuncControl
      SFuncControl.LFnMode = binReader.ReadByte()
      SFuncControl.RFnMode = binReader.ReadByte()
      SFuncControl.GPOPowerOnState = binReader.ReadByte()
      SFuncControl.GPOConfig0 = binReader.ReadByte()
      SFuncControl.GPOConfig1 = binReader.ReadByte()
      SFuncControl.SCOStateNum = binReader.ReadByte()
      SFuncControl.SCOPowerOnState = binReader.ReadByte()
      SFuncControl.SCOStateTable = binReader.ReadBytes(conSCOStateTableSize)
      SFuncControl.SCOGPOMask = binReader.ReadByte()
      SFuncControl.PWMPeriod = binReader.ReadByte()
      SFuncControl.PWMLevelNum = binReader.ReadByte()
      SFuncControl.PWMPowerOnLevel = binReader.ReadByte()
      SFuncControl.PWMLevelTable = binReader.ReadBytes(conPWMLevelTableSize)
      ' ReadUInt16 takes two bytes, low byte first: the stored bytes 34h and 12h give 1234h.
      SFuncControl.PWMAutoOffTime = binReader.ReadUInt16()
      SFuncControl.LEDInverted = binReader.ReadByte()
      SFuncControl.Reserved0 = binReader.ReadBytes(conSFuncControlReserved0ByteNum)
      SFuncControl.SuspendControl = binReader.ReadByte()
      SFuncControl.EmergencyLEDAutoOffTime = binReader.ReadByte()
      SFuncControl.Reserved1 = binReader.ReadBytes(conSFuncControlReserved1ByteNum)

      'Matrix0~Matrix3
      Matrix0 = binReader.ReadBytes(conMatrixSize)
      Matrix1 = binReader.ReadBytes(conMatrixSize)
      Matrix2 = binReader.ReadBytes(conMatrixSize)
      Matrix3 = binReader.ReadBytes(conMatrixSize)

      'SKTable
      For i = 0 To conScanCodeTableSize - 1
         ScanCodeTable(i).Flag = binReader.ReadByte()
         ' USBCode1 precedes USBCode0 in the stream. Save and CompareTo keep the same order, so
         ' swapping these lines would exchange the two bytes on reload.
         ScanCodeTable(i).USBCode1 = binReader.ReadByte()
         ScanCodeTable(i).USBCode0 = binReader.ReadByte()
         ScanCodeTable(i).PS2Set1Code = binReader.ReadByte()
         ScanCodeTable(i).PS2Set2Code = binReader.ReadByte()
         ScanCodeTable(i).PS2Set3Code = binReader.ReadByte()
      Next

      'PS2 Set3 Key Types
      PS2Set3KeyTypeTypematic = binReader.ReadBytes(conPS2Set3KeyTypeTableSize)
      PS2Set3KeyTypeMakeOnly = binReader.ReadBytes(conPS2Set3KeyTypeTableSize)

      'External PS2
      ExtPS2CodeToSKey = binReader.ReadBytes(conExtPS2CodeToSKeySize)
      ExtPS2E0CodeToSKey = binReader.ReadBytes(conExtPS2E0CodeToSKeySize)

      'Unused
      Unused = binReader.ReadBytes(conUnusedByteNum)

      ' Restores the fixed key names and clears IsSKKeyModified, so earlier name edits are lost
      ' after a load.
      GenerateSKKeyName()
      ' Closing the BinaryReader also closes dataStream, so the caller cannot read from or seek on
      ' that stream afterwards.
      binReader.Close()
   End Sub

   ''' <summary>
   ''' Writes the image from the stream's current position in the same field order Load reads. When
   ''' every array has its constructed length, the output is exactly 2560 bytes.
   ''' </summary>
   Public Sub Save(ByVal dataStream As Stream)
      Dim i As Integer
      ' The writer starts at dataStream's current position and overwrites any bytes already there.
      Dim binWriter As New BinaryWriter(dataStream)
      Dim storePosition As Integer = CInt(dataStream.Position)

      'Header
      binWriter.Write(Header.FormatID)
      ' Write(Byte()) emits the array's full current length. The sizes of these arrays therefore
      ' decide the layout, and a wrong-sized array shifts every later field.
      binWriter.Write(Header.Reserved0)
      binWriter.Write(Header.MfrData)
      binWriter.Write(Header.Reserved1)
      binWriter.Write(Header.DebounceDownTime)
      binWriter.Write(Header.DebounceUpTime)
      binWriter.Write(Header.Reserved2)

      'SFuncControl
      binWriter.Write(SFuncControl.LFnMode)
      binWriter.Write(SFuncControl.RFnMode)
      binWriter.Write(SFuncControl.GPOPowerOnState)
      binWriter.Write(SFuncControl.GPOConfig0)
      binWriter.Write(SFuncControl.GPOConfig1)
      binWriter.Write(SFuncControl.SCOStateNum)
      binWriter.Write(SFuncControl.SCOPowerOnState)
      binWriter.Write(SFuncControl.SCOStateTable)
      binWriter.Write(SFuncControl.SCOGPOMask)
      binWriter.Write(SFuncControl.PWMPeriod)
      binWriter.Write(SFuncControl.PWMLevelNum)
      binWriter.Write(SFuncControl.PWMPowerOnLevel)
      binWriter.Write(SFuncControl.PWMLevelTable)
      ' Written low byte first, matching ReadUInt16 in Load. The value 1234h is written as 34h
      ' then 12h.
      binWriter.Write(SFuncControl.PWMAutoOffTime)
      binWriter.Write(SFuncControl.LEDInverted)
      binWriter.Write(SFuncControl.Reserved0)
      binWriter.Write(SFuncControl.SuspendControl)
      binWriter.Write(SFuncControl.EmergencyLEDAutoOffTime)
      binWriter.Write(SFuncControl.Reserved1)

      'Matrix0~Matrix3
      binWriter.Write(Matrix0)
      binWriter.Write(Matrix1)
      binWriter.Write(Matrix2)
      binWriter.Write(Matrix3)

      'SKTable
      For i = 0 To conScanCodeTableSize - 1
         ' Six bytes per entry, in the same order Load reads them and CompareTo checks them.
         binWriter.Write(ScanCodeTable(i).Flag)
         binWriter.Write(ScanCodeTable(i).USBCode1)
         binWriter.Write(ScanCodeTable(i).USBCode0)
         binWriter.Write(ScanCodeTable(i).PS2Set1Code)
         binWriter.Write(ScanCodeTable(i).PS2Set2Code)
         binWriter.Write(ScanCodeTable(i).PS2Set3Code)
      Next

      'PS2 Set3 Key Types
      binWriter.Write(PS2Set3KeyTypeTypematic)
      binWriter.Write(PS2Set3KeyTypeMakeOnly)

      'External PS2
      binWriter.Write(ExtPS2CodeToSKey)
      binWriter.Write(ExtPS2E0CodeToSKey)

      'Unused
      binWriter.Write(Unused)

      ' Closing the writer flushes the buffered bytes and closes dataStream, so the caller must
      ' not write to that stream again.
      binWriter.Close()
   End Sub

   ''' <summary>
   ''' Overwrites all 256 slots with fixed labels, which discards any earlier edits, and clears
   ''' IsSKKeyModified. The constructor and Load both call it.
   ''' </summary>
   Sub GenerateSKKeyName()
      IsSKKeyModified = False
      SKKeyName(0) = "No Key"
      SKKeyName(1) = "ROLLOVER"
      SKKeyName(2) = "POSTFAIL"
      SKKeyName(3) = "UNDEFINED"
      SKKeyName(4) = "A"
      SKKeyName(5) = "B"
      SKKeyName(6) = "C"
      SKKeyName(7) = "D"
      SKKeyName(8) = "E"
      SKKeyName(9) = "F"
      SKKeyName(10) = "G"
      SKKeyName(11) = "H"
      SKKeyName(12) = "I"
      SKKeyName(13) = "J"
      SKKeyName(14) = "K"
      SKKeyName(15) = "L"
      SKKeyName(16) = "M"
      SKKeyName(17) = "N"
      SKKeyName(18) = "O"
      SKKeyName(19) = "P"
      SKKeyName(20) = "Q"
      SKKeyName(21) = "R"
      SKKeyName(22) = "S"
      SKKeyName(23) = "T"
      SKKeyName(24) = "U"
      SKKeyName(25) = "V"
      SKKeyName(26) = "W"
      SKKeyName(27) = "X"
      SKKeyName(28) = "Y"
      SKKeyName(29) = "Z"
      SKKeyName(30) = "1"
      SKKeyName(31) = "2"
      SKKeyName(32) = "3"
      SKKeyName(33) = "4"
      SKKeyName(34) = "5"
      SKKeyName(35) = "6"
      SKKeyName(36) = "7"
      SKKeyName(37) = "8"
      SKKeyName(38) = "9"
      SKKeyName(39) = "0"
      SKKeyName(40) = "ENTER"
      SKKeyName(41) = "ESC"
      SKKeyName(42) = "BACKSPACE"
      SKKeyName(43) = "TAB"
      SKKeyName(44) = "SPACE"
      SKKeyName(45) = "-/_"
      SKKeyName(46) = "=/+"
      SKKeyName(47) = "[/{"
      SKKeyName(48) = "]/}"
      SKKeyName(49) = "\/|"
      SKKeyName(50) = "KEY42"
      SKKeyName(51) = ";/:"
      ' The doubled quote is VB's escape for one quote character, so this label is three
      ' characters long.
      SKKeyName(52) = "'/"""
      SKKeyName(53) = "`/~"
      SKKeyName(54) = ",/<"
      SKKeyName(55) = "./>"
      SKKeyName(56) = "//?"
      SKKeyName(57) = "CAPSLOCK"
      SKKeyName(58) = "F1"
      SKKeyName(59) = "F2"
      SKKeyName(60) = "F3"
      SKKeyName(61) = "F4"
      SKKeyName(62) = "F5"
      SKKeyName(63) = "F6"
      SKKeyName(64) = "F7"
      SKKeyName(65) = "F8"
      SKKeyName(66) = "F9"
      SKKeyName(67) = "F10"
      SKKeyName(68) = "F11"
      SKKeyName(69) = "F12"
      SKKeyName(70) = "PRINT SCRN"
      SKKeyName(71) = "SCROLLOCK"
      SKKeyName(72) = "PAUSE"
      SKKeyName(73) = "INSERT"
      SKKeyName(74) = "HOME"
      SKKeyName(75) = "PAGE UP"
      SKKeyName(76) = "DELETE"
      SKKeyName(77) = "END"
      SKKeyName(78) = "PAGE DOWN"
      SKKeyName(79) = "ARWR"
      SKKeyName(80) = "ARWL"
      SKKeyName(81) = "ARWDN"
      SKKeyName(82) = "ARWUP"
      SKKeyName(83) = "NUMLOCK"
      SKKeyName(84) = "N/"
      SKKeyName(85) = "N*"
      SKKeyName(86) = "N-"
      SKKeyName(87) = "N+"
      SKKeyName(88) = "NENTER"
      SKKeyName(89) = "N1"
      SKKeyName(90) = "N2"
      SKKeyName(91) = "N3"
      SKKeyName(92) = "N4"
      SKKeyName(93) = "N5"
      SKKeyName(94) = "N6"
      SKKeyName(95) = "N7"
      SKKeyName(96) = "N8"
      SKKeyName(97) = "N9"
      SKKeyName(98) = "N0"
      SKKeyName(99) = "N."
      SKKeyName(100) = "KEY45"
      SKKeyName(101) = "APPL"
      SKKeyName(102) = "POWER"
      SKKeyName(103) = "N="
      SKKeyName(104) = "F13"
      SKKeyName(105) = "F14"
      SKKeyName(106) = "F15"
      SKKeyName(107) = "F16"
      SKKeyName(108) = "F17"
      SKKeyName(109) = "F18"
      SKKeyName(110) = "F19"
      SKKeyName(111) = "F20"
      SKKeyName(112) = "F21"
      SKKeyName(113) = "F22"
      SKKeyName(114) = "F23"
      SKKeyName(115) = "F24"
      SKKeyName(116) = "LCTRL"
      SKKeyName(117) = "LSHIFT"
      SKKeyName(118) = "LALT"
      SKKeyName(119) = "LWIN"
      SKKeyName(120) = "RCTRL"
      SKKeyName(121) = "RSHIFT"
      SKKeyName(122) = "RALT"
      SKKeyName(123) = "RWIN"
      SKKeyName(124) = "SK124"
      SKKeyName(125) = "SK125"
      SKKeyName(126) = "SK126"
      SKKeyName(127) = "SK127"
      SKKeyName(128) = "SK128"
      SKKeyName(129) = "SK129"
      SKKeyName(130) = "SK130"
      SKKeyName(131) = "SK131"
      SKKeyName(132) = "SK132"
      SKKeyName(133) = "KEY107"
      SKKeyName(134) = "KEY="
      SKKeyName(135) = "INTL1"
      SKKeyName(136) = "INTL2"
      SKKeyName(137) = "INTL3"
      SKKeyName(138) = "INTL4"
      SKKeyName(139) = "INTL5"
      SKKeyName(140) = "INTL6"
      SKKeyName(141) = "INTL7"
      SKKeyName(142) = "INTL8"
      SKKeyName(143) = "INTL9"
      SKKeyName(144) = "LANG1"
      SKKeyName(145) = "LANG2"
      SKKeyName(146) = "LANG3"
      SKKeyName(147) = "LANG4"
      SKKeyName(148) = "LANG5"
      SKKeyName(149) = "LANG6"
      SKKeyName(150) = "LANG7"
      SKKeyName(151) = "LANG8"
      SKKeyName(152) = "LANG9"
      SKKeyName(153) = "PWR"
      SKKeyName(154) = "SLEEP"
      SKKeyName(155) = "WAKE"
      SKKeyName(156) = "SK156"
      SKKeyName(157) = "SK157"
      SKKeyName(158) = "LFN"
      SKKeyName(159) = "RFN"
      SKKeyName(160) = "HELP"
      SKKeyName(161) = "NXTRK"
      SKKeyName(162) = "PVTRK"
      SKKeyName(163) = "STOP"
      SKKeyName(164) = "PLAY"
      SKKeyName(165) = "VOL"
      SKKeyName(166) = "MUTE"
      SKKeyName(167) = "BASS"
      SKKeyName(168) = "TREBLE"
      SKKeyName(169) = "BASSBOOST"
      SKKeyName(170) = "LOUDNESS"
      SKKeyName(171) = "VOLDN"
      SKKeyName(172) = "VOLUP"
      SKKeyName(173) = "BASSUP"
      SKKeyName(174) = "BASSDN"
      SKKeyName(175) = "TREBUP"
      SKKeyName(176) = "TREBDN"
      SKKeyName(177) = "CCFG"
      SKKeyName(178) = "WORD"
      SKKeyName(179) = "SPRD"
      SKKeyName(180) = "EMAIL"
      SKKeyName(181) = "CALND"
      SKKeyName(182) = "CALC"
      SKKeyName(183) = "AV"
      SKKeyName(184) = "LBRWS"
      SKKeyName(185) = "WBRWS"
      SKKeyName(186) = "CHAT"
      SKKeyName(187) = "LGOFF"
      SKKeyName(188) = "NXAPP"
      SKKeyName(189) = "PVAPP"
      SKKeyName(190) = "SPELL"
      SKKeyName(191) = "FBRWS"
      SKKeyName(192) = "NEW"
      SKKeyName(193) = "OPEN"
      SKKeyName(194) = "CLOSE"
      SKKeyName(195) = "SAVE"
      SKKeyName(196) = "PRINT"
      SKKeyName(197) = "UNDO"
      SKKeyName(198) = "COPY"
      SKKeyName(199) = "CUT"
      SKKeyName(200) = "PASTE"
      SKKeyName(201) = "WSEARCH"
      SKKeyName(202) = "WHOME"
      SKKeyName(203) = "WBACK"
      SKKeyName(204) = "WFWD"
      SKKeyName(205) = "WSTOP"
      SKKeyName(206) = "WRFSH"
      SKKeyName(207) = "WBKMK"
      SKKeyName(208) = "REDO"
      SKKeyName(209) = "REPLY"
      SKKeyName(210) = "MSFWD"
      SKKeyName(211) = "SEND"
      SKKeyName(212) = "OFFICE"
      SKKeyName(213) = "TASK"
      SKKeyName(214) = "CUST_0"
      SKKeyName(215) = "CUST_1"
      SKKeyName(216) = "CUST_2"
      SKKeyName(217) = "CUST_3"
      SKKeyName(218) = "CUST_4"
      SKKeyName(219) = "CUST_5"
      SKKeyName(220) = "CUST_6"
      SKKeyName(221) = "CUST_7"
      SKKeyName(222) = "CUST_8"
      SKKeyName(223) = "CUST_9"
      SKKeyName(224) = "CUST_10"
      SKKeyName(225) = "CUST_11"
      SKKeyName(226) = "CUST_12"
      SKKeyName(227) = "CUST_13"
      SKKeyName(228) = "CUST_14"
      SKKeyName(229) = "CUST_15"
      SKKeyName(230) = "CUST_16"
      SKKeyName(231) = "CUST_17"
      SKKeyName(232) = "CUST_18"
      SKKeyName(233) = "CUST_19"
      SKKeyName(234) = "CUST_20"
      SKKeyName(235) = "CUST_21"
      SKKeyName(236) = "CUST_22"
      SKKeyName(237) = "CUST_23"
      SKKeyName(238) = "CUST_24"
      SKKeyName(239) = "CUST_25"
      SKKeyName(240) = "CUST_26"
      SKKeyName(241) = "CUST_27"
      SKKeyName(242) = "CUST_28"
      SKKeyName(243) = "CUST_29"
      SKKeyName(244) = "CUST_30"
      SKKeyName(245) = "CUST_31"
      SKKeyName(246) = "CUST_32"
      SKKeyName(247) = "CUST_33"
      SKKeyName(248) = "CUST_34"
      SKKeyName(249) = "CUST_35"
      SKKeyName(250) = "CUST_36"
      SKKeyName(251) = "CUST_37"
      SKKeyName(252) = "CUST_38"
      SKKeyName(253) = "CUST_39"
      SKKeyName(254) = "CUST_40"
      SKKeyName(255) = "CUST_41"
   End Sub

   ''' <summary>
   ''' Fills all 73 slots, indices 0 to 72, with fixed labels. Only the constructor calls it.
   ''' </summary>
   Sub GenerateFuncName()
      SKFuncName(0) = "Null"
      SKFuncName(1) = "Reserved0"
      SKFuncName(2) = "Reserved1"
      SKFuncName(3) = "Reserved2"
      SKFuncName(4) = "Reserved3"
      SKFuncName(5) = "Reserved4"
      SKFuncName(6) = "Reserved5"
      SKFuncName(7) = "Reserved6"
      SKFuncName(8) = "Reserved7"
      SKFuncName(9) = "LFn"
      SKFuncName(10) = "RFn"
      SKFuncName(11) = "Backlight Cycle Inc"
      SKFuncName(12) = "Backlight Cycle Dec"
      SKFuncName(13) = "Backlight Inc"
      SKFuncName(14) = "Backlight Dec"
      SKFuncName(15) = "Backlight Toggle"
      SKFuncName(16) = "Backlight Off"
      SKFuncName(17) = "Backlight On"
      SKFuncName(18) = "SOC Cycle Inc"
      SKFuncName(19) = "SOC Cycle Dec"
      SKFuncName(20) = "SOC Inc"
      SKFuncName(21) = "SOC Dec"
      SKFuncName(22) = "Alert LED"
      SKFuncName(23) = "Reserved8"
      SKFuncName(24) = "GPO 0 Low"
      SKFuncName(25) = "GPO 1 Low"
      SKFuncName(26) = "GPO 2 Low"
      SKFuncName(27) = "GPO 3 Low"
      SKFuncName(28) = "GPO 4 Low"
      SKFuncName(29) = "GPO 5 Low"
      SKFuncName(30) = "GPO 6 Low"
      SKFuncName(31) = "GPO 7 Low"
      SKFuncName(32) = "GPO 0 High"
      SKFuncName(33) = "GPO 1 High"
      SKFuncName(34) = "GPO 2 High"
      SKFuncName(35) = "GPO 3 High"
      SKFuncName(36) = "GPO 4 High"
      SKFuncName(37) = "GPO 5 High"
      SKFuncName(38) = "GPO 6 High"
      SKFuncName(39) = "GPO 7 High"
      SKFuncName(40) = "GPO 0 Toggle"
      SKFuncName(41) = "GPO 1 Toggle"
      SKFuncName(42) = "GPO 2 Toggle"
      SKFuncName(43) = "GPO 3 Toggle"
      SKFuncName(44) = "GPO 4 Toggle"
      SKFuncName(45) = "GPO 5 Toggle"
      SKFuncName(46) = "GPO 6 Toggle"
      SKFuncName(47) = "GPO 7 Toggle"
      SKFuncName(48) = "KeyMs LBtn Down"
      SKFuncName(49) = "KeyMs RBtn Down"
      SKFuncName(50) = "KeyMs MBtn Down"
      SKFuncName(51) = "KeyMs 4Btn Down"
      SKFuncName(52) = "KeyMs 5Btn Down"
      SKFuncName(53) = "KeyMs Z Plus Down"
      SKFuncName(54) = "KeyMs Z Minus Down"
      SKFuncName(55) = "KeyMs X Plus Down"
      SKFuncName(56) = "KeyMs X Minus Down"
      SKFuncName(57) = "KeyMs Y Plus Down"
      SKFuncName(58) = "KeyMs Y Minus Down"
      SKFuncName(59) = "KeyMs LBtn Up"
      SKFuncName(60) = "KeyMs RBtn Up"
      SKFuncName(61) = "KeyMs MBtn Up"
      SKFuncName(62) = "KeyMs 4Btn Up"
      SKFuncName(63) = "KeyMs 5Btn Up"
      SKFuncName(64) = "KeyMs Z Plus Up"
      SKFuncName(65) = "KeyMs Z Minus Up"
      SKFuncName(66) = "KeyMs X Plus Up"
      SKFuncName(67) = "KeyMs X Minus Up"
      SKFuncName(68) = "KeyMs Y Plus Up"
      SKFuncName(69) = "KeyMs Y Minus Up"
      SKFuncName(70) = "ExtPS2 Lock"
      SKFuncName(71) = "ExtPS2 Unlock"
      SKFuncName(72) = "ExtPS2 Toggle"
   End Sub

#End Region

#Region "  User defined structures, functions and classes "

   '
   'Header class
   '
   Public Class CHeader
      ''' <summary>
      ''' Holds the first byte of the image.
      ''' </summary>
      Public FormatID As Byte
      Public Reserved0 As Byte()
      Public MfrData As Byte()
      Public Reserved1 As Byte()
      Public DebounceDownTime As Byte
      Public DebounceUpTime As Byte
      Public Reserved2 As Byte()

      ''' <summary>
      ''' A VB ReDim bound is the highest index, so ReDim Reserved0(6) yields 7 elements. These
      ''' literal bounds give 7, 20, 8 and 2 elements, matching the header constants, and must
      ''' change together with them.
      ''' </summary>
      Sub New()
         ReDim Reserved0(6)
         ReDim MfrData(19)
         ReDim Reserved1(7)
         ReDim Reserved2(1)
      End Sub

   End Class

   '
   'SFuncControl class
   '
   Public Class CSFuncControl
      Public LFnMode As Byte
      Public RFnMode As Byte
      Public GPOPowerOnState As Byte
      Public GPOConfig0 As Byte
      Public GPOConfig1 As Byte
      Public SCOStateNum As Byte
      Public SCOPowerOnState As Byte
      Public SCOStateTable As Byte()
      Public SCOGPOMask As Byte
      Public PWMPeriod As Byte
      Public PWMLevelNum As Byte
      Public PWMPowerOnLevel As Byte
      Public PWMLevelTable As Byte()
      ''' <summary>
      ''' The only two-byte field in the control block. It is read and written low byte first.
      ''' </summary>
      Public PWMAutoOffTime As UInt16
      Public LEDInverted As Byte
      Public Reserved0 As Byte()
      Public SuspendControl As Byte
      Public EmergencyLEDAutoOffTime As Byte
      Public Reserved1 As Byte()

      ''' <summary>
      ''' Bounds are the constants minus one, giving 16, 16, 2 and 6 elements, which keeps the block
      ''' at 56 bytes.
      ''' </summary>
      Sub New()
         ReDim SCOStateTable(conSCOStateTableSize - 1)
         ReDim PWMLevelTable(conPWMLevelTableSize - 1)
         ReDim Reserved0(conSFuncControlReserved0ByteNum - 1)
         ReDim Reserved1(conSFuncControlReserved1ByteNum - 1)
      End Sub

   End Class

   '
   'SK Table class
   '
   Public Class CScanCodeEntry
      ''' <summary>
      ''' Six single-byte fields that Load, Save and CompareTo handle in declaration order. Each
      ''' entry therefore takes exactly 6 bytes of the image.
      ''' </summary>
      Public Flag As Byte
      Public USBCode1 As Byte
      Public USBCode0 As Byte
      Public PS2Set1Code As Byte
      Public PS2Set2Code As Byte
      Public PS2Set3Code As Byte

   End Class

   '
   'FnKeyMode enumeration
   '
   Public Enum FnKeyMode As Integer
      ''' <summary>
      ''' With default numbering, Level is 0 and Toggle is 1.
      ''' </summary>
      Level
      Toggle
   End Enum

#End Region

End Class
