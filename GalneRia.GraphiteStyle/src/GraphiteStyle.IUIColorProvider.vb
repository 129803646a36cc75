''' <summary>
''' Lets an outside object store and supply the shared GraphiteStyle Variation level.
''' </summary>
Public Interface IUIColorProvider
    Property UIColor As Double
End Interface
