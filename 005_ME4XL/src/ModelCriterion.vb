''' <summary>
''' Model selection criterion of Run Latent Class, stored in the settings sheet and passed to the
''' latent-class engine as searchIResults(1): 0 ranks solutions by -2 log likelihood, 3 by AIC (the
''' values of frmLatentClass's numCritSelect).
''' </summary>
Public Enum ModelCriterion
    UseLogLikelihood = 0
    UseAICCriterion = 3
End Enum
