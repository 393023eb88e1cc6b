Imports TestData
Imports Xunit

''' <summary>The tests run one after another against one upload-service stand-in.</summary>
<CollectionDefinition("StandIn")>
Public Class StandInCollection
    Implements ICollectionFixture(Of StandInFixture)
End Class
