Imports VelmeNex.StrataFrame.Tools

''' <summary>
''' Defines whether a profile script is a preprofile or postprofile script.
''' </summary>
Public Enum ScriptType

    ''' <summary>
    ''' Numbering starts at 1, so zero matches neither script type.
    ''' </summary>
    <EnumDisplayValue("Pre-Deploy Script")>
    PreProfileScript = 1

    <EnumDisplayValue("Post-Deploy Script")>
    PostProfileScript = 2

End Enum
