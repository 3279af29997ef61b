''' <summary>
''' Accuracy levels numbered from Unknown at 0 up to Premise at 9.
''' </summary>
Public Enum KmlAccuracy
    Unknown = 0
    Country = 1
    Region = 2
    SubRegion = 3
    Town = 4
    Postcode = 5
    Street = 6
    Intersection = 7
    Address = 8
    Premise = 9
End Enum
