' NUnit tests for CityCollection: each test starts from player 1's collection from
' PlayerCitiesFactory, sets city health, then checks AllCitiesDestroyed or RandomCity.
Imports NUnit.Framework

<TestFixture()> _
Public Class CityCollectionTests
    Dim CityCollection As CityCollection

    <SetUp()> _
    Public Sub SetUp()
        CityCollection = New CityCollection
        ' The tests index cities 0 through 4, so player 1's collection must hold at least five
        ' cities.
        CityCollection = PlayerCitiesFactory.GetCitiesForPlayerNumber(1)
    End Sub

    <Test()> _
    Public Sub AllCitiesDestroyed__Should_return_false_if_cities_with_health_greater_than_0()
        CityCollection.cities(0).Health = 120
        CityCollection.cities(1).Health = 100
        CityCollection.cities(2).Health = 0
        CityCollection.cities(3).Health = 100
        ' A health of 1 should keep AllCitiesDestroyed false.
        CityCollection.cities(4).Health = 1
        Assert.IsFalse(CityCollection.AllCitiesDestroyed)
    End Sub

    <Test()> _
    Public Sub AllCitiesDestroyed__Should_return_true_if_all_cities_health_less_than_0()
        CityCollection.cities(0).Health = 0
        CityCollection.cities(1).Health = 0
        CityCollection.cities(2).Health = 0
        ' Zero and negative health are both expected to count as destroyed.
        CityCollection.cities(3).Health = -50
        CityCollection.cities(4).Health = 0
        Assert.IsTrue(CityCollection.AllCitiesDestroyed)
    End Sub

    <Test()> _
    Public Sub RandomCity__Should_return_valid_city()
        Dim TestCity As City

        TestCity = CityCollection.RandomCity

        Assert.IsNotNull(TestCity)

        Assert.IsInstanceOfType(GetType(City), TestCity)
    End Sub

End Class
