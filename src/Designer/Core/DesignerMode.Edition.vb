Namespace Designer

    Partial Friend Class DesignerMode

        ''' <summary>True for the Free edition, and without a licence (no edition at all).</summary>
        Friend Shared Function IsLimitedEdition() As Boolean
            ' OrElse means GetEdition is asked only when a licence exists; having no licence
            ' counts as limited.
            Return EditionManager.License Is Nothing OrElse EditionManager.GetEdition() = EditionManager.EditionNames.FreeName
        End Function

        ''' <summary>
        ''' With no licence, AndAlso makes this and IsEnterpriseEdition False without calling
        ''' GetEdition.
        ''' </summary>
        Friend Shared Function IsProfessionalEdition() As Boolean
            Return EditionManager.License IsNot Nothing AndAlso EditionManager.GetEdition() = EditionManager.EditionNames.ProfessionalName
        End Function

        ''' <summary>
        ''' Uses the same licence guard as IsProfessionalEdition.
        ''' </summary>
        Friend Shared Function IsEnterpriseEdition() As Boolean
            Return EditionManager.License IsNot Nothing AndAlso EditionManager.GetEdition() = EditionManager.EditionNames.EnterpriseName
        End Function

    End Class

End Namespace
