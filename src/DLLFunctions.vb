''' <summary>
''' Maps entry points of one native J1939/UDS diagnostic library to VB functions that the forms call
''' directly; nothing is stored here. Every entry returns a status code, and the shown caller treats
''' a negative result from RequestDownload or GetStatus as failure.
''' </summary>
Module DLLFunctions
    ''' <summary>
    ''' A Declare with no character-set modifier passes String arguments as ANSI, so sVendorName,
    ''' and later SentBytes, reach the library as single-byte strings.
    ''' </summary>
    Public Declare Function Connect Lib ".\J1939DIAG_UDS.dll" (ByVal nLen As Integer, ByVal sVendorName As String, _
                                                         ByVal nSpeed As Integer, ByVal nMode As Integer) As Integer
    Public Declare Function StartDiagSession Lib ".\J1939DIAG_UDS.dll" (ByVal bSessionType As Byte) As Integer
    ''' <summary>
    ''' Buffer parameters are ByRef Byte, so callers pass the first element of a byte array, as with
    ''' gMemSize(0), and the library gets the address of that element.
    ''' </summary>
    Public Declare Function ReadProductionData Lib ".\J1939DIAG_UDS.dll" (ByVal nLen As Integer, ByRef bytes As Byte) As Integer
    Public Declare Function ReadDataByID Lib ".\J1939DIAG_UDS.dll" (ByVal nLen As Integer, ByRef bytes As Byte, _
                                    ByVal AddrHOB As Byte, ByVal AddrLOB As Byte) As Integer
    Public Declare Function ReadMemoryByAddr Lib ".\J1939DIAG_UDS.dll" (ByVal nLen As Integer, ByRef bytes As Byte, _
                                    ByVal AddrHOB As Byte, ByVal AddrLOB As Byte) As Integer
    ''' <summary>
    ''' Here nLen is a Byte rather than an Integer, unlike the other read and write calls, so a
    ''' length above 255 cannot be passed.
    ''' </summary>
    Public Declare Function WriteDataByID Lib ".\J1939DIAG_UDS.dll" (ByVal nLen As Byte, ByRef bytes As Byte, _
                                    ByVal AddrHOB As Byte, ByVal AddrLOB As Byte) As Integer
    Public Declare Function WriteMemoryByAddr Lib ".\J1939DIAG_UDS.dll" (ByVal nLen As Integer, ByRef bytes As Byte, _
                                    ByVal AddrHOB As Byte, ByVal AddrLOB As Byte) As Integer
    Public Declare Function EraseFlash Lib ".\J1939DIAG_UDS.dll" () As Integer
    Public Declare Function InitializeDownload Lib ".\J1939DIAG_UDS.dll" (ByVal nLen As Integer, ByVal SentBytes As String) As Integer
    ''' <summary>
    ''' nLen carries the string length, as in RequestDownload(Len(gHexFileName), gHexFileName, ...).
    ''' </summary>
    Public Declare Function RequestDownload Lib ".\J1939DIAG_UDS.dll" (ByVal nLen As Integer, ByVal SentBytes As String, ByRef MemSize As Byte) As Integer
    ''' <summary>
    ''' ProgramRadar calls this every 100 ms from the UI thread while RequestDownload runs on a
    ''' worker thread. Mode 1 gives the total bytes, 2 the bytes sent and 3 the percent, so 250 sent
    ''' of 1000 shows as "250 of 1000".
    ''' </summary>
    Public Declare Function GetStatus Lib ".\J1939DIAG_UDS.dll" (ByVal intMode As Integer) As Integer
    Public Declare Function RoutineControl Lib ".\J1939DIAG_UDS.dll" (ByVal nLen As Integer, ByRef SentBytes As Byte, ByRef RetBytes As Byte) As Integer
    Public Declare Function ReadAllFaults Lib ".\J1939DIAG_UDS.dll" (ByVal nLen As Integer, ByRef faultList As Byte) As Integer
    Public Declare Function SendDM11Message Lib ".\J1939DIAG_UDS.dll" () As Integer
    Public Declare Function SendDMRequest Lib ".\J1939DIAG_UDS.dll" (ByVal Len As Integer, ByRef bytes As Byte) As Integer
    Public Declare Function ClearDiagnosticInformation Lib ".\J1939DIAG_UDS.dll" () As Integer


    'Security Access
    Public Declare Function RequestSecurityAccess4B Lib ".\J1939DIAG_UDS.dll" (ByVal bAccessMode As Byte, ByRef lSeed As UInteger) As Integer
    ''' <summary>
    ''' The seed goes in by value and the computed key comes back through Password; the three
    ''' CalcPassword variants share this signature.
    ''' </summary>
    Public Declare Function CalcPassword4BytesCSample Lib ".\J1939DIAG_UDS.dll" (ByVal bAccessMode As Byte, ByVal Seed As UInteger, ByRef Password As UInteger) As Integer
    Public Declare Function CalcPassword4BytesDSample Lib ".\J1939DIAG_UDS.dll" (ByVal bAccessMode As Byte, ByVal Seed As UInteger, ByRef Password As UInteger) As Integer
    Public Declare Function CalcPassword4BytesPABS_E8 Lib ".\J1939DIAG_UDS.dll" (ByVal bAccessMode As Byte, ByVal Seed As UInteger, ByRef Password As UInteger) As Integer
    Public Declare Function ConvertPassword Lib ".\J1939DIAG_UDS.dll" (ByRef Numbers As UInteger, ByVal Key As UInteger) As Integer
    Public Declare Function SendKey4B Lib ".\J1939DIAG_UDS.dll" (ByVal nLen As Integer, ByRef bytes As Byte) As Integer
    ''' <summary>
    ''' Returns Long, a 64-bit value in VB.NET, unlike the Integer results of the other entries.
    ''' </summary>
    Public Declare Function TesterPresent Lib ".\J1939DIAG_UDS.dll" () As Long
    Public Declare Function ResetECU Lib ".\J1939DIAG_UDS.dll" (ByVal bResetType As Byte) As Integer
    Public Declare Function Disconnect Lib ".\J1939DIAG_UDS.dll" () As Integer
    ''' <summary>
    ''' The parameter group number is split into three bytes, so 0x01F2A3 is passed as 0x01, 0xF2,
    ''' 0xA3.
    ''' </summary>
    Public Declare Function RequestPGN Lib ".\J1939DIAG_UDS.dll" (ByVal PGNHigh As Byte, ByVal PGNMid As Byte, ByVal PGNLow As Byte, ByRef retbytes As Byte) As Integer
End Module
