''' <summary>
''' Geocoding response statuses, each pinned to an explicit integer rather than a sequential
''' default.
''' </summary>
Public Enum KmlStatusCode
    GoogleGeoNone = 0
    GoogleGeoSuccess = 200
    GoogleGeoServerError = 500
    GoogleGeoMissingQuery = 601
    GoogleGeoUnknownAddress = 602
    GoogleGeoUnavailableAddress = 603
    GoogleGeoBadKey = 610
    GoogleGeoTooManyQueries = 620
End Enum
