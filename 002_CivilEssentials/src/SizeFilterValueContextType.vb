''' <summary>
''' The part data contexts under which a size filter keeps its size: 401 the diameter of a round
''' section, 402 the height of a rectangular one (its width is 403).
''' </summary>
Public Enum SizeFilterValueContextType
    aeccSizeFilterValueContextPipeOrStructureDiameter = 401
    aeccSizeFilterValueContextRectangularHeight = 402
End Enum
