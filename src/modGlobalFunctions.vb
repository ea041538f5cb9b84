Imports System
Imports System.Threading.Thread
Imports System.Math
Imports Microsoft.Win32.Registry

Module modGlobalFunctions
    Public Function TwoDigitHex(ByRef HexString As String, ByVal digit As String) As String

        If (Len(digit)) = 1 Then
            HexString = "0" & digit
        Else
            HexString = digit
        End If

        TwoDigitHex = HexString

    End Function

    Public Function ConvertDTCToSPNFMI(ByVal strDTC As String, ByRef SPN As String, ByRef FMI As String) As Integer

        Dim lowbyte As String
        Dim highbyte As String
        Dim fmibyte As String
        Dim strLowByte As String = ""
        Dim strHighByte As String = ""
        Dim lngSPN As Long
        Dim bytSPN As Byte

        strDTC = Mid$(strDTC, 1, 6)

        If InStr(6, strDTC, " ") > 0 Then
            strDTC = "0" + strDTC
        End If

        lowbyte = CLng("&H" + Mid$(strDTC, 1, 2))
        highbyte = CLng("&H" + Mid$(strDTC, 3, 2))
        fmibyte = CLng("&H" + Mid$(strDTC, 5, 2))

        FMI = CLng(fmibyte) And &H1F

        If Len(FMI) = 1 Then FMI = "0" + FMI

        bytSPN = CLng(fmibyte) And &HE0

        bytSPN = bytSPN / &H20

        lngSPN = CLng("&H" + Hex(bytSPN) + TwoDigitHex(strHighByte, Hex$(highbyte)) + TwoDigitHex(strLowByte, Hex$(lowbyte)))

        SPN = lngSPN

    End Function

    Public Function CollItemExists(ByVal CollectionName As Collection, ByVal strMessage As String, ByRef blnExists As Boolean) As Integer

        On Error GoTo Err_CollItemExists

        'Expression and condition must return a value of True or False. 
        'If Expression is a numeric type, then condition returns False if expression is equal to 0. 
        'If Expression is not a numeric type, then condition returns False if expression evaluates 
        'to an Empty string; if expression is a String, then it is converted to a Boolean via CBool, 
        'if possible, but cannot be converted to a number. If expression is a String and conversion 
        'via CBool is not possible, or other types of objects are passed in, a run-time error is thrown.

        If VarType(CollectionName.Item(strMessage)) = VariantType.Integer Then
            blnExists = True
            Exit Function
        End If

Err_CollItemExists:
        blnExists = False
        Exit Function

    End Function

    Public Function GainSecurityAccess(ByVal DST As Integer) As Long

        Dim index As Integer = -1
        index = StartDiagSession(DST)

        If index < 0 Then
            gReflashStatus = FAIL
            MsgBox("Unable to start security access diagnostic session.")
            GoTo Err_GainSecurityAccess
        End If

        Dim bAccessMode As Byte
        Dim lPassword As UInteger
        Dim lSeed As UInteger

        If DST = nDiagSessionWABCOEOL Then
            bAccessMode = nAccessModeWABCOEOL
        ElseIf DST = nDiagSessionMIRABEXProg Then
            bAccessMode = 103
        Else
            index = -7   'indicates invalid Vehicle Address of the tool
            GoTo Err_GainSecurityAccess
        End If

        index = -1
        index = RequestSecurityAccess4B(bAccessMode, lSeed)

        'The 1939 master is not getting the data back from the slave.  This delay will fix the problem.
        System.Threading.Thread.Sleep(500)

        If index < 0 Then
            gReflashStatus = FAIL
            MsgBox("Unable to receive seed from ECU for security phase.")
            index = -8
            GoTo Err_GainSecurityAccess
        End If

        index = -1
        index = CalcPassword4BytesDSample(bAccessMode, lSeed, lPassword)
        If index <> 0 Then
            gReflashStatus = FAIL
            MsgBox("Unable to calculate password for gaining security access.")
            index = -9
            GoTo Err_GainSecurityAccess
        End If

        Dim lNumbers(4) As UInteger

        index = -1
        index = ConvertPassword(lNumbers(0), lPassword)

        index = functionSendKey4B(bAccessMode + 1, lNumbers)

        If index < 0 Then
            gReflashStatus = FAIL
            MsgBox("Unable to submit password for gaining security access.")
            index = -10
            GoTo Err_GainSecurityAccess
        End If

        Dim DataBytes(8) As Byte  ' 9 bytes.
        Dim bYear As Byte
        Dim bMonth As Byte
        Dim bDay As Byte

        GetDate(bYear, bMonth, bDay)
        DataBytes(0) = 0                            ' 0x00
        DataBytes(1) = 1                            ' 0x01
        DataBytes(2) = bYear                        ' 00 - 99
        DataBytes(3) = bMonth                       ' 01 - 12
        DataBytes(4) = bDay                         ' 01 - 31
        DataBytes(5) = Asc("P")                     ' 0x50
        DataBytes(6) = Asc("T")                     ' 0x54
        DataBytes(7) = Asc("1")                     ' 0x31
        DataBytes(8) = Asc("3")                     ' 0x33

        index = WriteDataByID(9, DataBytes(0), &HF1, &HFD)

        If index < 0 Then
            gReflashStatus = FAIL
            MsgBox("Unable to write fingerprint for gaining security access")
            index = -12
            GoTo Err_GainSecurityAccess
        End If

        GainSecurityAccess = index
        Exit Function

Err_GainSecurityAccess:

        GainSecurityAccess = index
        Exit Function

    End Function

    Public Function GainSecurityAccess_E8(ByVal DST As Integer) As Long

        Dim index As Integer = -1
        index = StartDiagSession(DST)

        If index < 0 Then
            MsgBox("Unable to start security access diagnostic session.")
            GoTo Err_GainSecurityAccess
        End If

        Dim bAccessMode As Byte
        Dim lPassword As Long
        Dim lSeed As Long

        Select Case DST

            Case 2
                bAccessMode = 3
            Case 64
                bAccessMode = 7
            Case 97
                bAccessMode = 99
            Case Else
                GoTo Err_GainSecurityAccess

        End Select

        index = -1
        index = RequestSecurityAccess4B(bAccessMode, lSeed)

        If index < 0 Then
            MsgBox("Unable to receive seed from ECU for security phase.")
            index = -8
            GoTo Err_GainSecurityAccess
        End If

        index = -1
        index = CalcPassword4BytesPABS_E8(DST, lSeed, lPassword)
        If index <> 0 Then
            MsgBox("Unable to calculate password for gaining security access.")
            index = -9
            GoTo Err_GainSecurityAccess
        End If

        Dim lNumbers(4) As UInteger

        index = -1
        index = ConvertPassword(lNumbers(0), lPassword)

        index = functionSendKey4B(bAccessMode + 1, lNumbers)

        If index < 0 Then
            MsgBox("Unable to submit password for gaining security access.")
            index = -10
            GoTo Err_GainSecurityAccess
        End If

        Dim DataBytes(9) As Byte  ' 10 bytes.
        Dim bYear As Byte
        Dim bMonth As Byte
        Dim bDay As Byte

        GetDate(bYear, bMonth, bDay)
        DataBytes(0) = 0                            ' 0x00
        DataBytes(1) = 1                            ' 0x01
        DataBytes(2) = bYear                        ' 00 - 99
        DataBytes(3) = bMonth                       ' 01 - 12
        DataBytes(4) = bDay                         ' 01 - 31
        DataBytes(5) = Asc("T")                     ' 0x54
        DataBytes(6) = Asc("L")                     ' 0x4C
        DataBytes(7) = Asc("B")                     ' 0x42
        DataBytes(8) = Asc("X")                     ' 0x58

        index = WriteDataByID(9, DataBytes(0), &HF1, &HFD)

        If index < 0 Then
            MsgBox("Unable to write fingerprint for gaining security access")
            index = -12
            GoTo Err_GainSecurityAccess
        End If

        GainSecurityAccess_E8 = index
        Exit Function

Err_GainSecurityAccess:

        GainSecurityAccess_E8 = index
        Exit Function

    End Function

    Public Function GetDate(ByRef bYear As Byte, ByRef bMonth As Byte, ByRef bDay As Byte)

        ' MS VB Year#, Month#, and DayofMonth# return values in "xxxx" format.
        ' We only need the last two digits.

        Dim sYear As String
        Dim sMonth As String
        Dim sDay As String

        sYear = CStr(Year(Now))
        sYear = Mid$(sYear, 3, 2)
        bYear = CByte("&H" + sYear)

        sMonth = CStr(Month(Now))
        bMonth = CByte("&H" + sMonth)

        sDay = CStr(Date.Now.Day)
        bDay = CByte("&H" + sDay)

        GetDate = 1

    End Function

    Public Function functionSendKey4B(ByVal nMode As Byte, ByVal lNumbers() As UInteger) As Long

        Dim abytNumbers(4) As Byte

        abytNumbers(0) = nMode
        abytNumbers(1) = CByte(lNumbers(1) And &HFF)
        abytNumbers(2) = CByte(lNumbers(2) And &HFF)
        abytNumbers(3) = CByte(lNumbers(3) And &HFF)
        abytNumbers(4) = CByte(lNumbers(4) And &HFF)

        functionSendKey4B = DLLFunctions.SendKey4B(5, abytNumbers(0))

    End Function

    Public Function CalcAngleDeviation(ByVal TwoByteAngle As Long) As String

        ' This Code is taken from the Sensor Alignment Procedure in modCommonFunctions.bas
        ' for the E6 Tool of this Windows Program.

        CalcAngleDeviation = Format((0.01 * TwoByteAngle) - 15, "0.00")

    End Function

    Public Function Get_LastVendor() As String

        Dim strLastVendor As String = ""

        strLastVendor = My.Computer.Registry.GetValue("HKEY_CURRENT_USER\Software\Solmeza MIRABEX\Solmeza MIRABEX PC Diagnostics\", "Vendor", Nothing)

        Get_LastVendor = strLastVendor

    End Function

    Public Function WriteToAddress(ByVal DataBytes As Integer, ByRef Data() As Byte, ByVal AddrHOB As Byte, ByVal AddrLOB As Byte) As Integer

        Dim Array(UBound(Data)) As Byte

        Dim i As Integer

        i = WriteMemoryByAddr(DataBytes, Data(0), AddrHOB, AddrLOB)

        If (i < 0) Then
            MsgBox("Unable to write to memory address 0x00" & AddrLOB)
            WriteToAddress = 0
            Exit Function
        End If

        i = ReadMemoryByAddr(DataBytes, Array(0), AddrHOB, AddrLOB)

        If (i < 0) Then
            MsgBox("Unable to read memory address 0x00" & AddrLOB)
            WriteToAddress = 0
            Exit Function
        End If

        For j As Integer = 0 To UBound(Data)

            If Not Array(j) = Data(j) Then
                MsgBox("Data written and read back do not match at memory address 0x00" & AddrLOB)
                WriteToAddress = 0
                Data(j) = Array(j)
                Exit Function
            End If

        Next

        WriteToAddress = 1

    End Function

    Public Function FileRead(ByVal strPathAndName As String, ByRef FileArray() As String) As Boolean

        Dim intLines As Integer = -1

        Try

            FileOpen(1, strPathAndName, OpenMode.Input)
            'FileArray(0) is the Programming DataBase Version.
            'Entire DataBase is contained in the rest of the array.

            While Not EOF(1)
                ReDim Preserve FileArray(intLines + 1)
                intLines = UBound(FileArray)
                FileArray(intLines) = LineInput(1)
            End While

            ReDim Preserve FileArray(intLines)

            FileRead = True
            FileClose(1)
            Exit Function

        Catch

            FileRead = False
            Exit Function

        End Try

    End Function

    Public Function WriteVersion() As Integer

        Dim index As Long = -1
        Dim pArray(27) As Byte  ' 28 bytes.
        Dim pArray2(27) As Byte  ' 28 bytes.
        blnF1F0Byte8Correct = False

        index = ReadDataByID(28, pArray(0), &HF1, &HF0)

        If index < 0 Then
            gReflashStatus = FAIL
            MsgBox("Unable to read MIRABEX Production Data")
            WriteVersion = False
            Exit Function
        End If

        Dim nChecksum As Short

        nChecksum = 0

        pArray(7) = 32 'Exec Version 9.02

        Dim I As Integer

        For I = 0 To 25
            nChecksum = nChecksum + pArray(I)
        Next

        nChecksum = nChecksum + 1

        Dim strHex As String

        strHex = Hex$(nChecksum)

        If Len(strHex) = 1 Then
            strHex = "000" & strHex
        ElseIf Len(strHex) = 2 Then
            strHex = "00" & strHex
        ElseIf Len(strHex) = 3 Then
            strHex = "0" & strHex
        End If

        Dim strHOB As String
        Dim strLOB As String

        strHOB = Mid$(strHex, 1, 2)
        strLOB = Mid$(strHex, 3, 2)

        pArray(26) = CByte("&H" + strHOB)
        pArray(27) = CByte("&H" + strLOB)

        index = WriteDataByID(28, pArray(0), &HF1, &HF0)

        If index < 0 Then
            gReflashStatus = FAIL
            MsgBox("Unable to write MIRABEX Production Data, Error=" & index)
            WriteVersion = False
            Exit Function
        End If

        index = ReadDataByID(28, pArray2(0), &HF1, &HF0)

        If index < 0 Then
            gReflashStatus = FAIL
            MsgBox("Unable to read MIRABEX Production Data")
            WriteVersion = False
            Exit Function
        End If

        For I = 0 To UBound(pArray)

            If Not pArray2(I) = pArray(I) Then
                MsgBox("Data written and read back from ECU do not match.")
            End If

        Next

        WriteVersion = 1

    End Function

    Public Function WriteWrongVersion() As Integer

        Dim index As Long = -1
        Dim pArray(27) As Byte  ' 28 bytes.
        Dim pArray2(27) As Byte  ' 28 bytes.
        blnF1F0Byte8Correct = False

        index = ReadDataByID(28, pArray(0), &HF1, &HF0)

        If index < 0 Then
            gReflashStatus = FAIL
            MsgBox("Unable to read MIRABEX Production Data")
            WriteWrongVersion = False
            Exit Function
        End If

        Dim nChecksum As Short

        nChecksum = 0

        ' Change the version breifly.
        pArray(7) = &H30 ' 06xxxx

        Dim I As Integer

        For I = 0 To 25
            nChecksum = nChecksum + pArray(I)
        Next

        nChecksum = nChecksum + 1

        Dim strHex As String

        strHex = Hex$(nChecksum)

        If Len(strHex) = 1 Then
            strHex = "000" & strHex
        ElseIf Len(strHex) = 2 Then
            strHex = "00" & strHex
        ElseIf Len(strHex) = 3 Then
            strHex = "0" & strHex
        End If

        Dim strHOB As String
        Dim strLOB As String

        strHOB = Mid$(strHex, 1, 2)
        strLOB = Mid$(strHex, 3, 2)

        pArray(26) = CByte("&H" + strHOB)
        pArray(27) = CByte("&H" + strLOB)

        index = WriteDataByID(28, pArray(0), &HF1, &HF0)

        If index < 0 Then
            gReflashStatus = FAIL
            MsgBox("Unable to write MIRABEX Production Data, Error=" & index)
            WriteWrongVersion = False
            Exit Function
        End If

        index = ReadDataByID(28, pArray2(0), &HF1, &HF0)

        If index < 0 Then
            gReflashStatus = FAIL
            MsgBox("Unable to read MIRABEX Production Data")
            WriteWrongVersion = False
            Exit Function
        End If

        For I = 0 To UBound(pArray)

            If Not pArray2(I) = pArray(I) Then
                MsgBox("Data written and read back from ECU do not match.")
            End If

        Next

        WriteWrongVersion = 1

    End Function

    Public Function FileExists(ByVal strPathAndName As String) As Boolean

        If System.IO.File.Exists(strPathAndName) = True Then
            FileExists = True
        Else
            FileExists = False
        End If

    End Function

End Module
