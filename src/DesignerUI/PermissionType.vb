' Audience choices for access: everyone, nobody, by sign-in state, or one role.
Namespace DesignerUI
    Friend Enum PermissionType
        Everyone
        NoOne
        SignedIn
        NotSignedIn
        SpecificRole
    End Enum
End Namespace
