''' <summary>
''' Defines methods that must be created whenever a Profile object or collection is created
''' </summary>
Public Interface IProfile

    ''' <summary>
    ''' Implementers load every item that belongs to the profile with this key.
    ''' </summary>
    Sub GetAllByProfilePK(ProfilePK As Integer)

End Interface
