' Stand-in for the commercial DynaPDF library (not available here): the callback, enums and
' structures of its namespace DynaPDF that Cmd10_PDF uses. Enum values as in DynaPDF's interface.
Namespace DynaPDF

    ''' <summary>Error callback of CPDF. ErrMessage is an ANSI string.</summary>
    Public Delegate Function TErrorProc(ByVal Data As IntPtr, ByVal ErrCode As Integer, ByVal ErrMessage As IntPtr, ByVal ErrType As Integer) As Integer

    Public Enum TImportFlags As Integer
        ifImportAll = &HFFFFFFE
        ifImportAsPage = &H80000000
    End Enum
    Public Enum TImportFlags2 As Integer
        if2UseProxy = &H4
    End Enum
    Public Enum TPwdType As Integer
        ptOpen = 0
    End Enum
    Public Enum TPageCoord As Integer
        pcTopDown = 1
    End Enum
    Public Enum TFStyle As Integer
        fsItalic = &H1
        fsUnderlined = &H4
        fsBold = &H2BC00000
    End Enum
    Public Enum TCodepage As Integer
        cp1252 = 2
    End Enum
    Public Enum TTextAlign As Integer
        taLeft = 0
        taCenter = 1
        taRight = 2
    End Enum
    Public Enum TCheckBoxChar As Integer
        ccCheck = 0
        ccCircle = 1
    End Enum
    Public Enum TFieldFlags As Integer
        ffPassword = &H2000
        ffEdit = &H40000
    End Enum
    Public Enum TFieldColor As Integer
        fcBackColor = 0
        fcBorderColor = 1
    End Enum
    Public Enum TPDFColorSpace As Integer
        esDeviceRGB = 0
    End Enum
    Public Enum TDocumentInfo As Integer
        diProducer = 3
    End Enum
    Public Enum TOCAppEvent As Integer
        aePrint = 2
    End Enum
    Public Enum TAnnotFlattenFlags As Integer
        affMarkupAnnots = &H2
    End Enum
    Public Enum TPDFPrintFlags As Integer
        pffAutoRotateAndCenter = &H4
        pffShrinkToPrintArea = &H10
    End Enum
    Public Enum TConformanceType As Integer
        ctPDFA_1b_2005 = 0
        ctNormalize = 1
        ctPDFA_2b = 2
        ctPDFA_3b = 3
        ctZUGFeRD_Basic = 4
        ctZUGFeRD_Comfort = 5
        ctZUGFeRD_Extended = 6
    End Enum

    Public Structure TRectL
        Public rLeft As Integer
        Public rTop As Integer
        Public rRight As Integer
        Public rBottom As Integer
    End Structure

    ''' <summary>A form field as GetFieldEx reads it: Value = /V, DefValue = /DV, MapName = /TM,
    ''' ExpValue = the on-state of a check box or radio button, TextAlign = /Q.</summary>
    Public Structure TPDFFieldEx
        Public Handle As Integer
        Public Value As String
        Public DefValue As String
        Public ExpValue As String
        Public MapName As String
        Public TextAlign As TTextAlign
    End Structure

    ''' <summary>An embedded file. Buffer is unmanaged memory owned by the CPDF until CloseFile.</summary>
    Public Structure TPDFFileSpec
        Public Buffer As IntPtr
        Public BufSize As Integer
        Public FileName As String
        Public Desc As String
    End Structure

End Namespace
