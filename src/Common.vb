' Holds a whole 3072-byte configuration image as typed fields. Load reads it and Save1 writes it
' back in one fixed field order, so any field added to one of those two methods must be added at
' the same place in the other. Save first has CalculateCRC serialize the image into memory and add
' up every byte before the trailing four, then stores that sum in CRC and writes the image out.
' CompareTo reuses the same in-memory serialization to test two images byte by byte, ignoring the
' checksum. The Common module keeps one shared image and starts the main form.
Imports Microsoft.VisualBasic.FileIO.FileSystem
Imports System.IO

''' <summary>
''' The nested setting types mirror the on-disk records. Several are structures kept in fields
''' (DeviceInfo, ShiftInputs, SwitchKb, Rotary, ExtShiftOutputs and the Pwm elements), and Load
''' updates them in place through the field path. Copying one into a local variable and editing
''' that copy would leave the image unchanged.
''' </summary>
Public Class CFormatAB
    Implements IComparable

    ''' <summary>
    ''' The layout read and written below adds up to exactly this size: header 74 + SFuncControl
    ''' 166 + matrices 640 + scan-code table 1536 + PS/2 and ghost tables 296 + Unused 356 + CRC
    ''' 4 = 3072 bytes.
    ''' </summary>
    Public Const conFileSize = &HC00

    ''' <summary>
    ''' Load compares Header.FormatID against this value.
    ''' </summary>
    Public Const conFormatID = &HAA
    ''' <summary>
    ''' Each of the four matrix layers takes 160 bytes. Together they fill offsets 240 to 879 of
    ''' the image, right after the SFuncControl block.
    ''' </summary>
    Public Const conMatrixSize = 160
    ''' <summary>
    ''' The 20 MfrData bytes and 44 Padding1 bytes fill out the 74-byte header after its 10
    ''' bytes of fixed fields.
    ''' </summary>
    Public Const conMfrDataByteNum As Integer = 20
    Public Const conPadding1ByteNum As Integer = 44
    ''' <summary>
    ''' Padding2 is the last 10 bytes of the SFuncControl block, which therefore ends at offset
    ''' 240.
    ''' </summary>
    Public Const conPadding2ByteNum As Integer = 10

    Public Const conSCOStateTableSize As Integer = 16
    Public Const conPWMLevelTableSize = 16

    Public Const conSFuncControlReserved0ByteNum As Byte = 18
    Public Const conSFuncControlReserved1ByteNum As Byte = 26

    ''' <summary>
    ''' There are 256 entries of 6 bytes each, 1536 bytes in all, starting at offset 880 right
    ''' after the four matrices.
    ''' </summary>
    Public Const conScanCodeTableSize = 256

    Public Const conPS2Set3KeyTypeTableSize = 18
    Public Const conExtPS2CodeToSKeySize = 144
    Public Const conExtPS2E0CodeToSKeySize = 96
    Public Const conGhostDisabledFlagByteSize As Integer = 20
    ''' <summary>
    ''' These 356 bytes end at offset 3068, so the four-byte CRC takes the last four bytes of
    ''' the 3072-byte image.
    ''' </summary>
    Public Const conUnusedByteNum = 356

    ''' <summary>
    ''' There is one name for each index 0 to 255, the full range of a Byte.
    ''' </summary>
    Public Const conSKKeyNum = 256
    ''' <summary>
    ''' GenerateFuncName fills only index 0 of these 129 entries, and the rest stay Nothing.
    ''' </summary>
    Public Const conSKFuncNum = 129

    Public Header As CHeader

    Public SFuncControl As CSFuncControl

    ''' <summary>
    ''' The layers are allocated at full size here, so the Clear and Copy methods work before
    ''' any Load. Load later replaces each array with the one ReadBytes returns.
    ''' </summary>
    Public Matrix0() As Byte = New Byte(conMatrixSize - 1) {}
    Public Matrix1() As Byte = New Byte(conMatrixSize - 1) {}
    Public Matrix2() As Byte = New Byte(conMatrixSize - 1) {}
    Public Matrix3() As Byte = New Byte(conMatrixSize - 1) {}

    ''' <summary>
    ''' The elements are a class type and start as Nothing, so the constructor must create all
    ''' 256 before Load or Save1 touches them.
    ''' </summary>
    Public ScanCodeTable(conScanCodeTableSize - 1) As CScanCodeEntry

    Public PS2Set3KeyTypeTypematic(conPS2Set3KeyTypeTableSize - 1) As Byte
    Public PS2Set3KeyTypeMakeOnly(conPS2Set3KeyTypeTableSize - 1) As Byte
    Public ExtPS2CodeToSKey(conExtPS2CodeToSKeySize - 1) As Byte
    Public ExtPS2E0CodeToSKey(conExtPS2E0CodeToSKeySize - 1) As Byte
    Public GhostDisabledFlagByte(conGhostDisabledFlagByteSize - 1) As Byte

    Public Unused(conUnusedByteNum - 1) As Byte

    ''' <summary>
    ''' CRC holds the checksum as read from the file or as last set by Save. It is a plain
    ''' additive byte sum, not a polynomial CRC.
    ''' </summary>
    Public CRC As UInt32

    Public SKKeyName(conSKKeyNum - 1) As String
    Public SKFuncName(conSKFuncNum - 1) As String
    ''' <summary>
    ''' GenerateSKKeyName resets this flag to False, including when Load calls it.
    ''' </summary>
    Public IsSKKeyModified As Boolean

    ''' <summary>
    ''' Level has the value 0 and Toggle the value 1.
    ''' </summary>
    Public Enum FnKeyMode As Integer
        Level
        Toggle
    End Enum

    ''' <summary>
    ''' CalculateCRC fills this with the sum of the current serialized image. After Load it can
    ''' be compared with CRC to see whether the stored checksum matches the loaded data.
    ''' </summary>
    Public CalculatedCRC As UInt32

    ''' <summary>
    ''' On disk the header is 74 bytes: Length 2, FormatID 1, Padding0 1, DeviceInfo 6, MfrData
    ''' 20 and Padding1 44.
    ''' </summary>
    Public Class CHeader
        Public Length As UInt16
        Public FormatID As Byte
        Public Padding0 As Byte
        Public DeviceInfo As CDeviceInfo
        Public MfrData() As Byte = New Byte(conMfrDataByteNum - 1) {}
        Public Padding1() As Byte = New Byte(conPadding1ByteNum - 1) {}
    End Class

    ''' <summary>
    ''' On disk this record is 68 bytes: four single bytes, then PowerOnStates and Inverted at
    ''' 32 bytes each.
    ''' </summary>
    Public Class CShiftOutputs_Settings
        ''' <summary>
        ''' PowerOnStates and Inverted each hold this many bytes, and Load reads exactly this
        ''' many into each.
        ''' </summary>
        Public Const SHIFT_OUTPUTS_NUM_OF_IC As Integer = 32
        Public NumOf As Byte
        Public Pad0 As Byte
        Public Pad1 As Byte
        Public Pad2 As Byte
        Public PowerOnStates() As Byte = New Byte(SHIFT_OUTPUTS_NUM_OF_IC - 1) {}
        Public Inverted() As Byte = New Byte(SHIFT_OUTPUTS_NUM_OF_IC - 1) {}

    End Class

    ''' <summary>
    ''' On disk this is 24 bytes: Flags 4, four Period/Duty pairs at 4 bytes each, and the
    ''' 4-byte timeout.
    ''' </summary>
    Public Class CBacklight4Pwm_Settings
        Public Flags As UInt32
        ''' <summary>
        ''' The upper bound 3 gives four elements. Because CPwm is a structure, the elements
        ''' exist zeroed without New, and Load assigns their fields directly.
        ''' </summary>
        Public Pwm(3) As CPwm
        Public Backlight_AutoOffTimeout As UInt32
    End Class

    ''' <summary>
    ''' On disk this is 12 bytes: NumOf and Enabled at 2 bytes each, then four 2-byte power-on
    ''' values.
    ''' </summary>
    Public Class CDac_Settings
        ''' <summary>
        ''' Load loops DAC_NUM times while Save1 loops PowerOnValue.Length times. Both are 4
        ''' here, and they must stay equal or the two methods will disagree on the layout.
        ''' </summary>
        Public Const DAC_NUM As Integer = 4
        Public NumOf As UInt16
        Public Enabled As UInt16
        Public PowerOnValue(3) As UInt16
    End Class

    ''' <summary>
    ''' The sub-records are stored in declaration order and total 166 bytes: 12 + 12 + 16 + 12 +
    ''' 68 + 24 + 12 + 10 of padding.
    ''' </summary>
    Public Class CSFuncControl
        Public ShiftInputs As CShiftInputs_Settings
        Public SwitchKb As CSwitchKb_Settings
        Public Rotary As CRotary_Settings
        Public ExtShiftOutputs As CExtShiftOutputs_Settings

        Public ShiftOutputs As CShiftOutputs_Settings
        Public Backlight4Pwm As CBacklight4Pwm_Settings
        Public Dac As CDac_Settings

        Public Padding2() As Byte = New Byte(conPadding2ByteNum - 1) {}

        ''' <summary>
        ''' ShiftOutputs, Backlight4Pwm and Dac are classes and would be Nothing without these
        ''' New calls. The structure members are already zeroed, so New only resets them.
        ''' </summary>
        Public Sub New()
            ShiftInputs = New CShiftInputs_Settings
            SwitchKb = New CSwitchKb_Settings
            Rotary = New CRotary_Settings
            ExtShiftOutputs = New CExtShiftOutputs_Settings
            ShiftOutputs = New CShiftOutputs_Settings
            Backlight4Pwm = New CBacklight4Pwm_Settings
            Dac = New CDac_Settings
        End Sub
    End Class

    ''' <summary>
    ''' On disk this is 12 bytes: four single bytes, then the 8-byte Enabled mask.
    ''' </summary>
    Public Structure CShiftInputs_Settings
        Public NumOf As Byte
        Public Pad0 As Byte
        Public Pad1 As Byte
        Public Pad2 As Byte
        Public Enabled As UInt64
    End Structure

    ''' <summary>
    ''' On disk this is 12 bytes. The two debounce timeouts sit in the positions other records
    ''' use for padding.
    ''' </summary>
    Public Structure CSwitchKb_Settings
        Public NumOf As Byte
        Public DownDebounceTimeout As Byte
        Public UpDebounceTimeout As Byte
        Public Pad As Byte
        Public Enabled As UInt64
    End Structure

    ''' <summary>
    ''' On disk this is 16 bytes: four single bytes, the 8-byte Enabled mask and the 4-byte
    ''' IsHalfDetentFlags.
    ''' </summary>
    Public Structure CRotary_Settings
        Public NumOf As Byte
        Public Pad0 As Byte
        Public Pad1 As Byte
        Public Pad2 As Byte
        Public Enabled As UInt64
        Public IsHalfDetentFlags As UInt32
    End Structure

    ''' <summary>
    ''' On disk this is 12 bytes: four single bytes, then two 4-byte masks.
    ''' </summary>
    Public Structure CExtShiftOutputs_Settings
        Public NumOf As Byte
        Public Pad0 As Byte
        Public Pad1 As Byte
        Public Pad2 As Byte
        Public PowerOnStates As UInt32
        Public Inverted As UInt32
    End Structure

    ''' <summary>
    ''' Each entry is 4 bytes, Period before Duty.
    ''' </summary>
    Public Structure CPwm
        Public Period As UInt16
        Public Duty As UInt16
    End Structure

    ''' <summary>
    ''' On disk this is 6 bytes: two UInt16 values, then two single bytes.
    ''' </summary>
    Public Structure CDeviceInfo
        Public PartNo As UInt16
        Public Version As UInt16
        Public Revision As Byte
        Public ApplicationType As Byte
    End Structure


    ''' <summary>
    ''' Each entry is 6 bytes in this field order. Note that USBCode1 is stored before USBCode0.
    ''' </summary>
    Public Class CScanCodeEntry
        Public Flag As Byte
        Public USBCode1 As Byte
        Public USBCode0 As Byte
        Public PS2Set1Code As Byte
        Public PS2Set2Code As Byte
        Public PS2Set3Code As Byte
    End Class

    ''' <summary>
    ''' The constructor creates the header, the SFuncControl block and every scan-code entry, so
    ''' that Load can assign into existing objects. It then fills in the key and function names.
    ''' </summary>
    Public Sub New()

        Dim intI As Integer

        Header = New CHeader
        SFuncControl = New CSFuncControl

        ' This must run before any Load, because Load writes into the Flag and code fields of
        ' the existing entries instead of creating new ones.
        For intI = 0 To conScanCodeTableSize - 1
            ScanCodeTable(intI) = New CScanCodeEntry
        Next

        GenerateSKKeyName()
        GenerateFuncName()
    End Sub

    ''' <summary>
    ''' Zeroes all 160 bytes of the layer. The Clear methods for the other layers work the same
    ''' way.
    ''' </summary>
    Public Sub ClearMatrix0()
        Dim intI As Integer

        For intI = 0 To conMatrixSize - 1
            Me.Matrix0(intI) = 0
        Next

    End Sub

    Public Sub ClearMatrix1()
        Dim intI As Integer

        For intI = 0 To conMatrixSize - 1
            Me.Matrix1(intI) = 0
        Next

    End Sub

    Public Sub ClearMatrix2()
        Dim intI As Integer

        For intI = 0 To conMatrixSize - 1
            Me.Matrix2(intI) = 0
        Next

    End Sub


    Public Sub ClearMatrix3()
        Dim intI As Integer

        For intI = 0 To conMatrixSize - 1
            Me.Matrix3(intI) = 0
        Next

    End Sub

    ''' <summary>
    ''' Copies only indices 0 to 143, which is 144 of the 160 bytes. The last 16 bytes of
    ''' Matrix1 keep whatever they held. The other Copy methods use the same 144-byte range.
    ''' </summary>
    Public Sub CopyMatrix0To1()
        Dim intI As Integer

        For intI = 0 To 143
            Me.Matrix1(intI) = Me.Matrix0(intI)
        Next

    End Sub

    Public Sub CopyMatrix0To2()
        Dim intI As Integer

        For intI = 0 To 143
            Me.Matrix2(intI) = Me.Matrix0(intI)
        Next

    End Sub

    Public Sub CopyMatrix0To3()
        Dim intI As Integer

        For intI = 0 To 143
            Me.Matrix3(intI) = Me.Matrix0(intI)
        Next

    End Sub

    ''' <summary>
    ''' Unlike the three methods above, this one copies from Matrix2 rather than Matrix0, over
    ''' the same 144-byte range.
    ''' </summary>
    Public Sub CopyMatrix2To3()
        Dim intI As Integer

        For intI = 0 To 143
            Me.Matrix3(intI) = Me.Matrix2(intI)
        Next
    End Sub

    ''' <summary>
    ''' Serializes both images with Save1 into separate memory streams and compares them byte by
    ''' byte. obj must be a CFormatAB, or CType throws.
    ''' </summary>
    Public Function CompareTo(ByVal obj As Object) As Integer Implements IComparable.CompareTo
        Dim intI As Integer
        Dim Format1 As CFormatAB
        Dim ByteArray1, ByteArray2 As Byte()
        Dim MemoryStream1 As MemoryStream

        Format1 = CType(obj, CFormatAB)
        MemoryStream1 = New MemoryStream

        ' Save1 also writes each object's stored CRC, but the loop below skips those bytes.
        ' Two images that differ only in their stored checksum therefore compare as equal.
        Me.Save1(MemoryStream1)
        ByteArray1 = MemoryStream1.ToArray
        ' A fresh stream is needed because Save1 closes the stream it writes to.
        MemoryStream1 = New MemoryStream
        Format1.Save1(MemoryStream1)

        ByteArray2 = MemoryStream1.ToArray

        ' For a 3072-byte image the bound is 3072 - 4 - 1 = 3067, so indices 0 to 3067 are
        ' compared and the four CRC bytes at 3068 to 3071 are ignored.
        For intI = 0 To ByteArray1.Length - 4 - 1
            If ByteArray1(intI) <> ByteArray2(intI) Then
                ' Any difference returns 1, whichever image would be greater. No path returns
                ' a negative value.
                Return 1
            End If
        Next


        Return 0

    End Function

    ''' <summary>
    ''' Reads the image from the stream's current position in exactly the field order Save1
    ''' writes. When it finishes, the stream is closed.
    ''' </summary>
    Public Sub Load(ByVal dataStream As System.IO.Stream)
        Dim intI As Integer

        If dataStream.Length < conFileSize Then

        End If

        ' BinaryReader reads multi-byte values little-endian. For example, the stored bytes 34
        ' 12 give a UInt16 of &H1234.
        Dim reader As System.IO.BinaryReader = New System.IO.BinaryReader(dataStream)
        Try
            Me.Header.Length = reader.ReadUInt16
            Me.Header.FormatID = reader.ReadByte
            Me.Header.Padding0 = reader.ReadByte

            If Me.Header.FormatID <> conFormatID Then

            End If

            ' DeviceInfo is a structure field, so assigning through Me.Header.DeviceInfo changes
            ' the stored value itself and not a copy.
            Me.Header.DeviceInfo.PartNo = reader.ReadUInt16
            Me.Header.DeviceInfo.Version = reader.ReadUInt16
            Me.Header.DeviceInfo.Revision = reader.ReadByte
            Me.Header.DeviceInfo.ApplicationType = reader.ReadByte

            ' ReadBytes replaces the array. If the stream ends early, it returns fewer bytes than
            ' requested, whereas ReadByte and ReadUInt16 throw EndOfStreamException.
            Me.Header.MfrData = reader.ReadBytes(conMfrDataByteNum)
            Me.Header.Padding1 = reader.ReadBytes(conPadding1ByteNum)

            ' The four single bytes, including the pads, are read and later written back, so a
            ' load followed by a save keeps them as they were.
            Me.SFuncControl.ShiftInputs.NumOf = reader.ReadByte
            Me.SFuncControl.ShiftInputs.Pad0 = reader.ReadByte
            Me.SFuncControl.ShiftInputs.Pad1 = reader.ReadByte
            Me.SFuncControl.ShiftInputs.Pad2 = reader.ReadByte
            Me.SFuncControl.ShiftInputs.Enabled = reader.ReadUInt64

            Me.SFuncControl.SwitchKb.NumOf = reader.ReadByte
            Me.SFuncControl.SwitchKb.DownDebounceTimeout = reader.ReadByte
            Me.SFuncControl.SwitchKb.UpDebounceTimeout = reader.ReadByte
            Me.SFuncControl.SwitchKb.Pad = reader.ReadByte
            Me.SFuncControl.SwitchKb.Enabled = reader.ReadUInt64

            Me.SFuncControl.Rotary.NumOf = reader.ReadByte
            Me.SFuncControl.Rotary.Pad0 = reader.ReadByte
            Me.SFuncControl.Rotary.Pad1 = reader.ReadByte
            Me.SFuncControl.Rotary.Pad2 = reader.ReadByte
            Me.SFuncControl.Rotary.Enabled = reader.ReadUInt64
            Me.SFuncControl.Rotary.IsHalfDetentFlags = reader.ReadUInt32

            Me.SFuncControl.ExtShiftOutputs.NumOf = reader.ReadByte
            Me.SFuncControl.ExtShiftOutputs.Pad0 = reader.ReadByte
            Me.SFuncControl.ExtShiftOutputs.Pad1 = reader.ReadByte
            Me.SFuncControl.ExtShiftOutputs.Pad2 = reader.ReadByte
            Me.SFuncControl.ExtShiftOutputs.PowerOnStates = reader.ReadUInt32
            Me.SFuncControl.ExtShiftOutputs.Inverted = reader.ReadUInt32

            Me.SFuncControl.ShiftOutputs.NumOf = reader.ReadByte
            Me.SFuncControl.ShiftOutputs.Pad0 = reader.ReadByte
            Me.SFuncControl.ShiftOutputs.Pad1 = reader.ReadByte
            Me.SFuncControl.ShiftOutputs.Pad2 = reader.ReadByte
            ' These are 32 bytes each, read straight into new arrays.
            Me.SFuncControl.ShiftOutputs.PowerOnStates = reader.ReadBytes(CFormatAB.CShiftOutputs_Settings.SHIFT_OUTPUTS_NUM_OF_IC)
            Me.SFuncControl.ShiftOutputs.Inverted = reader.ReadBytes(CFormatAB.CShiftOutputs_Settings.SHIFT_OUTPUTS_NUM_OF_IC)

            Me.SFuncControl.Backlight4Pwm.Flags = reader.ReadUInt32
            ' Four Period/Duty pairs, each read in that order, matching the loop in Save1.
            For intI = 0 To Me.SFuncControl.Backlight4Pwm.Pwm.Length - 1
                Me.SFuncControl.Backlight4Pwm.Pwm(intI).Period = reader.ReadUInt16
                Me.SFuncControl.Backlight4Pwm.Pwm(intI).Duty = reader.ReadUInt16
            Next
            Me.SFuncControl.Backlight4Pwm.Backlight_AutoOffTimeout = reader.ReadUInt32

            ' The DAC count and enable mask are two bytes each, unlike the one-byte NumOf fields
            ' of the other records.
            Me.SFuncControl.Dac.NumOf = reader.ReadUInt16
            Me.SFuncControl.Dac.Enabled = reader.ReadUInt16
            For intI = 0 To CFormatAB.CDac_Settings.DAC_NUM - 1
                Me.SFuncControl.Dac.PowerOnValue(intI) = reader.ReadUInt16
            Next

            ' Reads 10 bytes, the length of the array the constructor allocated, and brings the
            ' read position to offset 240.
            Me.SFuncControl.Padding2 = reader.ReadBytes(Me.SFuncControl.Padding2.Length)


            ' The layers follow directly at offset 240, in order 0 to 3.
            Me.Matrix0 = reader.ReadBytes(conMatrixSize)
            Me.Matrix1 = reader.ReadBytes(conMatrixSize)
            Me.Matrix2 = reader.ReadBytes(conMatrixSize)
            Me.Matrix3 = reader.ReadBytes(conMatrixSize)


            ' Reads 256 entries at 6 bytes each, 1536 bytes in all, ending at offset 2416.
            For intI = 0 To conScanCodeTableSize - 1
                Me.ScanCodeTable(intI).Flag = reader.ReadByte
                Me.ScanCodeTable(intI).USBCode1 = reader.ReadByte
                Me.ScanCodeTable(intI).USBCode0 = reader.ReadByte
                Me.ScanCodeTable(intI).PS2Set1Code = reader.ReadByte
                Me.ScanCodeTable(intI).PS2Set2Code = reader.ReadByte
                Me.ScanCodeTable(intI).PS2Set3Code = reader.ReadByte
            Next

            ' These six tables are 18 + 18 + 144 + 96 + 20 + 356 = 652 bytes, which bring the
            ' position to 3068.
            Me.PS2Set3KeyTypeTypematic = reader.ReadBytes(conPS2Set3KeyTypeTableSize)
            Me.PS2Set3KeyTypeMakeOnly = reader.ReadBytes(conPS2Set3KeyTypeTableSize)
            Me.ExtPS2CodeToSKey = reader.ReadBytes(conExtPS2CodeToSKeySize)
            Me.ExtPS2E0CodeToSKey = reader.ReadBytes(conExtPS2E0CodeToSKeySize)
            Me.GhostDisabledFlagByte = reader.ReadBytes(conGhostDisabledFlagByteSize)
            Me.Unused = reader.ReadBytes(conUnusedByteNum)

            ' The last four bytes, at offset 3068, hold the stored checksum.
            Me.CRC = reader.ReadUInt32

            ' Recomputes the sum from the fields just loaded, so CalculatedCRC can be checked
            ' against the CRC read from the file.
            CalculateCRC()

            ' Restores the default key names, replacing any edited ones, and clears
            ' IsSKKeyModified.
            GenerateSKKeyName()

        Finally
            ' Closing the BinaryReader also closes the caller's stream, even when a read throws.
            reader.Close()
        End Try

    End Sub

    ''' <summary>
    ''' Writes the image with a freshly computed checksum. Call Save1 directly only when the
    ''' stored CRC should be written unchanged.
    ''' </summary>
    Public Sub Save(ByVal dataStream As System.IO.Stream)
        CalculateCRC()

        ' The checksum must be assigned before Save1 runs so the trailer it writes holds the
        ' new sum. Since the sum excludes the CRC bytes, the old CRC value does not affect the
        ' result.
        Me.CRC = Me.CalculatedCRC

        Save1(dataStream)

    End Sub

    ''' <summary>
    ''' Serializes the image into memory and adds up every byte except the trailing four. At
    ''' most 3068 bytes of 255 each give 782,340, which fits easily in UInt32, so the sum never
    ''' overflows.
    ''' </summary>
    Public Sub CalculateCRC()

        Dim intI As Integer
        Dim ByteArray1 As Byte()
        Dim MemoryStream1 As MemoryStream
        MemoryStream1 = New MemoryStream

        ' Save1 closes this MemoryStream. MemoryStream.ToArray still returns the written bytes
        ' after the stream is closed.
        Me.Save1(MemoryStream1)
        ByteArray1 = MemoryStream1.ToArray
        ' The sum must start at zero because each call rebuilds it from scratch rather than
        ' adding to the previous result.
        Me.CalculatedCRC = 0

        ' Stops four bytes before the end so the stored CRC never counts toward its own value.
        ' For 3072 bytes the loop adds indices 0 to 3067.
        For intI = 0 To ByteArray1.Length - 4 - 1
            Me.CalculatedCRC += ByteArray1(intI)
        Next

    End Sub

    ''' <summary>
    ''' Writes every field from the stream's current position in the same order Load reads them,
    ''' including the current CRC value as it stands. The stream is closed when it finishes.
    ''' </summary>
    Public Sub Save1(ByVal dataStream As System.IO.Stream)

        Dim inti As Integer

        ' BinaryWriter writes little-endian, so UInt16 &H1234 goes out as the bytes 34 12,
        ' matching what Load expects.
        Dim binWriter As System.IO.BinaryWriter = New System.IO.BinaryWriter(dataStream)

        binWriter.Write(Me.Header.Length)
        binWriter.Write(Me.Header.FormatID)
        binWriter.Write(Me.Header.Padding0)

        binWriter.Write(Me.Header.DeviceInfo.PartNo)
        binWriter.Write(Me.Header.DeviceInfo.Version)
        binWriter.Write(Me.Header.DeviceInfo.Revision)
        binWriter.Write(Me.Header.DeviceInfo.ApplicationType)

        ' Byte arrays are written at their current lengths. If Load replaced one with a
        ' shorter array from a truncated file, the output shrinks by the same amount.
        binWriter.Write(Me.Header.MfrData)
        binWriter.Write(Me.Header.Padding1)

        binWriter.Write(Me.SFuncControl.ShiftInputs.NumOf)
        binWriter.Write(Me.SFuncControl.ShiftInputs.Pad0)
        binWriter.Write(Me.SFuncControl.ShiftInputs.Pad1)
        binWriter.Write(Me.SFuncControl.ShiftInputs.Pad2)
        binWriter.Write(Me.SFuncControl.ShiftInputs.Enabled)

        binWriter.Write(Me.SFuncControl.SwitchKb.NumOf)
        binWriter.Write(Me.SFuncControl.SwitchKb.DownDebounceTimeout)
        binWriter.Write(Me.SFuncControl.SwitchKb.UpDebounceTimeout)
        binWriter.Write(Me.SFuncControl.SwitchKb.Pad)
        binWriter.Write(Me.SFuncControl.SwitchKb.Enabled)

        binWriter.Write(Me.SFuncControl.Rotary.NumOf)
        binWriter.Write(Me.SFuncControl.Rotary.Pad0)
        binWriter.Write(Me.SFuncControl.Rotary.Pad1)
        binWriter.Write(Me.SFuncControl.Rotary.Pad2)
        binWriter.Write(Me.SFuncControl.Rotary.Enabled)
        binWriter.Write(Me.SFuncControl.Rotary.IsHalfDetentFlags)

        binWriter.Write(Me.SFuncControl.ExtShiftOutputs.NumOf)
        binWriter.Write(Me.SFuncControl.ExtShiftOutputs.Pad0)
        binWriter.Write(Me.SFuncControl.ExtShiftOutputs.Pad1)
        binWriter.Write(Me.SFuncControl.ExtShiftOutputs.Pad2)
        binWriter.Write(Me.SFuncControl.ExtShiftOutputs.PowerOnStates)
        binWriter.Write(Me.SFuncControl.ExtShiftOutputs.Inverted)

        binWriter.Write(Me.SFuncControl.ShiftOutputs.NumOf)
        binWriter.Write(Me.SFuncControl.ShiftOutputs.Pad0)
        binWriter.Write(Me.SFuncControl.ShiftOutputs.Pad1)
        binWriter.Write(Me.SFuncControl.ShiftOutputs.Pad2)
        binWriter.Write(Me.SFuncControl.ShiftOutputs.PowerOnStates)
        binWriter.Write(Me.SFuncControl.ShiftOutputs.Inverted)

        binWriter.Write(Me.SFuncControl.Backlight4Pwm.Flags)
        ' Writes Period then Duty for each of the four PWM entries, matching the read loop in
        ' Load.
        For inti = 0 To Me.SFuncControl.Backlight4Pwm.Pwm.Length - 1
            binWriter.Write(Me.SFuncControl.Backlight4Pwm.Pwm(inti).Period)
            binWriter.Write(Me.SFuncControl.Backlight4Pwm.Pwm(inti).Duty)
        Next
        binWriter.Write(Me.SFuncControl.Backlight4Pwm.Backlight_AutoOffTimeout)

        binWriter.Write(Me.SFuncControl.Dac.NumOf)
        binWriter.Write(Me.SFuncControl.Dac.Enabled)
        ' Loops over the array length, which must equal the DAC_NUM count that Load uses.
        For inti = 0 To Me.SFuncControl.Dac.PowerOnValue.Length - 1
            binWriter.Write(Me.SFuncControl.Dac.PowerOnValue(inti))
        Next

        binWriter.Write(Me.SFuncControl.Padding2)

        ' The four layers are written at 160 bytes each, from offset 240.
        binWriter.Write(Me.Matrix0)
        binWriter.Write(Me.Matrix1)
        binWriter.Write(Me.Matrix2)
        binWriter.Write(Me.Matrix3)


        ' Each entry is written as six bytes, in the same field order Load reads.
        For inti = 0 To conScanCodeTableSize - 1
            binWriter.Write(Me.ScanCodeTable(inti).Flag)
            binWriter.Write(Me.ScanCodeTable(inti).USBCode1)
            binWriter.Write(Me.ScanCodeTable(inti).USBCode0)
            binWriter.Write(Me.ScanCodeTable(inti).PS2Set1Code)
            binWriter.Write(Me.ScanCodeTable(inti).PS2Set2Code)
            binWriter.Write(Me.ScanCodeTable(inti).PS2Set3Code)
        Next

        binWriter.Write(Me.PS2Set3KeyTypeTypematic)
        binWriter.Write(Me.PS2Set3KeyTypeMakeOnly)
        binWriter.Write(Me.ExtPS2CodeToSKey)
        binWriter.Write(Me.ExtPS2E0CodeToSKey)
        binWriter.Write(Me.GhostDisabledFlagByte)
        binWriter.Write(Me.Unused)
        ' Writes the stored CRC as it is. Only Save refreshes it first, and CalculateCRC and
        ' CompareTo ignore these last four bytes.
        binWriter.Write(Me.CRC)

        ' Closing the writer also closes dataStream, so the caller cannot keep writing to it.
        binWriter.Close()

    End Sub

    ''' <summary>
    ''' Assigns a fixed label to every index 0 to 255, overwriting any edited names. Index 0,
    ''' "No Key", is the name for a byte value of zero.
    ''' </summary>
    Public Sub GenerateSKKeyName()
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

        SKKeyName(124) = "KBLOCK"

        SKKeyName(125) = "EXTPS2LOCK"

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

        '// System Function codes.
        SKKeyName(153) = "PWR"
        SKKeyName(154) = "SLEEP"
        SKKeyName(155) = "WAKE"

        '// Extra system function codes.
        SKKeyName(156) = "DELAY"  '// Delay next code one typematic period
        SKKeyName(157) = "EJECT"  '// CD-ROM eject
        SKKeyName(158) = "LFN"
        SKKeyName(159) = "RFN"

        '// Consumer Control codes.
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
        SKKeyName(171) = "VOLUP"
        SKKeyName(172) = "VOLDN"
        SKKeyName(173) = "BASSUP"
        SKKeyName(174) = "BASSDN"
        SKKeyName(175) = "TREBUP"
        SKKeyName(176) = "TREBDN"
        SKKeyName(177) = "CCFG"  '// Consumer Control
        '// Configuration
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
    ''' Sets only index 0. Every other entry of SKFuncName stays Nothing unless something else
    ''' assigns it.
    ''' </summary>
    Public Sub GenerateFuncName()

        Me.SKFuncName(0) = "Null"

    End Sub

End Class

''' <summary>
''' Holds the state shared by the whole application and its entry point.
''' </summary>
Module Common
    ''' <summary>
    ''' One image instance is created when the module is first used. Its constructor has already
    ''' filled the key names.
    ''' </summary>
    Public FormatABG As New CFormatAB

    Public FileNameG As String

    ''' <summary>
    ''' The name of the template image file.
    ''' </summary>
    Public Const FormatABTplFileName As String = "FormatABTpl-SK5213.bin"

    ''' <summary>
    ''' Windows Forms needs a single-threaded apartment on the UI thread, which this attribute
    ''' provides for the entry point.
    ''' </summary>
    <STAThread()>
    Public Sub main()
        ' This must run before any form is created, or the controls draw without visual
        ' styles.
        Application.EnableVisualStyles()
        ' Application.Run shows a new main form and blocks until that form closes, which ends
        ' the program.
        Application.Run(New FrmFormatAB)
    End Sub

End Module
