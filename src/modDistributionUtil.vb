''' <summary>
''' Definitions shared by the distribution file classes.
''' </summary>
Public Module modDistributionUtil
    ''' <summary>
    ''' How a distribution file is imported.
    ''' </summary>
    Public Enum importMode
        _normal
    End Enum
End Module
