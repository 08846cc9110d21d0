Imports System.Xml
Imports System.Xml.Schema

' IMPORTENT: do not use TAB spaces, instead use 4 SPACE spaces
' IMPORTENT: do not use TAB spaces, instead use 4 SPACE spaces
' IMPORTENT: do not use TAB spaces, instead use 4 SPACE spaces

''' <summary>
''' Members count up from 0, so an unset Empty variable reads as Yes, not No.
''' </summary>
Public Enum Empty
    Yes
    No
End Enum
'how to Validate an XML file
'1- DOM
'2- SAX
Public Enum ValidateQuickMethod
    DOM
    SAX
End Enum
Public Enum xmlDebugApp
    Notepad
    InternetExplorer
    CustomDebugApp
    XMLSpy
End Enum
''' <summary>
''' ePreserve is 0 and so the default when unset; adding or reordering members changes the
''' stored numbers.
''' </summary>
Public Enum xmlEncodingFormat
    'POSSIBLE VALUES: PRESERVE; NONE; UTF8; UTF16
    ePreserve
    eNone
    eUtf8
    eUtf16
End Enum
''' <summary>
''' An unset value means ComplexXMLGlobal, the first member.
''' </summary>
Public Enum xmlOutputFormat
    'Global Stylesheet Complex XML
    'Local Stylesheet Complex XML
    'Simple XML
    'JSON
    'JSON with Namespaces
    ComplexXMLGlobal
    ComplexXMLLocal
    SimpleXML
    JSON
    JSONNS
End Enum

' IMPORTENT: do not use TAB spaces, instead use 4 SPACE spaces
' IMPORTENT: do not use TAB spaces, instead use 4 SPACE spaces
' IMPORTENT: do not use TAB spaces, instead use 4 SPACE spaces
