' Lists four kinds of database object or script, each tagged with a human-readable display label.
Imports VelmeNex.StrataFrame.Tools

Public Enum ProfileSearchType

    <EnumDisplayValue("Stored Procedure")>
    StoredProcedure = 1

    <EnumDisplayValue("User-Defined Function")>
    UserDefinedFunction = 2

    <EnumDisplayValue("View")>
    View = 3

    <EnumDisplayValue("Pre/Post Deployment Script")>
    PrePostDeploymentScript = 4

End Enum
