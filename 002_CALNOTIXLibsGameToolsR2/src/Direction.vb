''' <summary>
''' Defines two values, TowardsMin as 0 and TowardsMax as 1, by default numbering.
''' </summary>
Public Enum Direction
    TowardsMin
    TowardsMax
End Enum

#Region " Directional Enums "
#End Region
