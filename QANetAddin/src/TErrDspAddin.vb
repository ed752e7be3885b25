' Declares two enumerations whose members count up from zero, so ROOT is 0 and DUMPNAMES is 7.
#Region "IMPORTS"
Imports System
Imports System.Windows.Forms
Imports EnvDTE
Imports Microsoft
Imports Microsoft.VisualBasic
Imports Microsoft.VisualStudio.VCProjectEngine
#End Region

#Region "enum TFeature"
Public Enum TFeature
    ROOT = 0
    PARSER
    PARSER_ENABLER
    ERRDSP
    PRJDSP
    GUI
    MESSAGE_BROWSER
    DUMPNAMES
End Enum
#End Region

#Region "enum TProduct"
''' <summary>
''' Because UNDEF is 0, a TProduct variable left unassigned holds UNDEF.
''' </summary>
Public Enum TProduct
    UNDEF = 0
    INTERNAL
    UTIL
    QACPP
    QAC
End Enum
#End Region
