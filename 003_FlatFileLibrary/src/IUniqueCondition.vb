''' <summary>
''' Contract for uniqueness conditions that expose only an Initiate step.
''' </summary>
Public Interface IUniqueCondition
    Sub Initiate()
End Interface
