Imports NUnit.Framework

''' <summary>
''' The rules that the menus and the computer players choose by.
''' </summary>
<TestFixture()> _
Public Class RulesTests

    ''' <summary>
    ''' Every warhead size is in stock, so only the deployed missile decides what may be fired; the
    ''' setter also sets the command center's flag.
    ''' </summary>
    Private Shared Function PlayerWithAllWarheads(ByVal missile As MissileAndWarheadTypes) As Player
        Dim gamePlayer As New Player(1)
        With gamePlayer.Inventory
            .SmallWarheads = 1 : .MediumWarheads = 1 : .LargeWarheads = 1 : .ExtraLargeWarheads = 1
        End With
        gamePlayer.MissileDeployed = missile
        Return gamePlayer
    End Function

    <Test()> _
    Public Sub A_missile_fires_warheads_of_its_own_size_or_smaller()
        ' A Medium missile passes the Small and Medium checks, which list Medium, and fails the
        ' Large and ExtraLarge checks, which do not.
        Dim medium As Player = PlayerWithAllWarheads(MissileAndWarheadTypes.Medium)
        Assert.IsTrue(medium.CanFireSmallWarhead)
        Assert.IsTrue(medium.CanFireMediumWarhead)
        Assert.IsFalse(medium.CanFireLargeWarhead)
        Assert.IsFalse(medium.CanFireExtraLargeWarhead)
        Assert.AreEqual(MissileAndWarheadTypes.Medium, medium.BestAvailableWarheadToLaunch)

        Dim extraLarge As Player = PlayerWithAllWarheads(MissileAndWarheadTypes.ExtraLarge)
        Assert.AreEqual(MissileAndWarheadTypes.ExtraLarge, extraLarge.BestAvailableWarheadToLaunch)
        ' Launching picks ExtraLarge, but bombing stops its checks at Large.
        Assert.AreEqual(MissileAndWarheadTypes.Large, extraLarge.BestAvailableWarheadToBomb)

        ' A Large missile can't carry the ExtraLarge warhead left in stock, and Medium and Large
        ' are removed, so the choice falls through to Small.
        Dim onlySmall As Player = PlayerWithAllWarheads(MissileAndWarheadTypes.Large)
        onlySmall.Inventory.MediumWarheads = 0
        onlySmall.Inventory.LargeWarheads = 0
        Assert.AreEqual(MissileAndWarheadTypes.Small, onlySmall.BestAvailableWarheadToLaunch)

        Dim unarmed As Player = PlayerWithAllWarheads(MissileAndWarheadTypes.None)
        ' Each CanFire check needs some missile to be deployed, so four warheads in stock still
        ' give False.
        Assert.IsFalse(unarmed.CanLaunchMissile)
        Assert.AreEqual(MissileAndWarheadTypes.None, unarmed.BestAvailableWarheadToLaunch)
    End Sub

    <Test()> _
    Public Sub Bombing_needs_a_deployed_bomber_and_a_warhead_smaller_than_extra_large()
        Dim gamePlayer As New Player(2)
        ' Extra-large warheads are not counted by CanBomb, so three of them give False even once
        ' the bomber is marked deployed.
        gamePlayer.Inventory.ExtraLargeWarheads = 3
        Assert.IsFalse(gamePlayer.CanBomb)

        ' Setting the field skips the setter, so no Bomber is created and the command center is
        ' never touched.
        gamePlayer._bomberDeployed = True
        Assert.IsFalse(gamePlayer.CanBomb)

        gamePlayer.Inventory.LargeWarheads = 1
        Assert.IsTrue(gamePlayer.CanBomb)
        ' The warhead a computer bombs with needs no deployed missile.
        Assert.AreEqual(MissileAndWarheadTypes.Large, gamePlayer.BestAvailableWarheadToBomb)
    End Sub

    <Test()> _
    Public Sub The_largest_missile_in_stock_is_deployed_first()
        Dim gamePlayer As New Player(3)
        ' An empty inventory falls through every check to None.
        Assert.AreEqual(MissileAndWarheadTypes.None, gamePlayer.BestAvailableMissileToDeploy)
        gamePlayer.Inventory.SmallMissiles = 2
        gamePlayer.Inventory.LargeMissiles = 1
        ' The checks run from ExtraLarge down, so one Large beats two Small.
        Assert.AreEqual(MissileAndWarheadTypes.Large, gamePlayer.BestAvailableMissileToDeploy)
    End Sub

    <Test()> _
    Public Sub Inventory_checks_count_only_their_own_kinds()
        Dim inventory As New Inventory
        inventory.SmallWarheads = 1
        inventory.AntiMissile = 1
        ' Warheads and anti-missiles count toward their own checks but never toward weapons to
        ' deploy.
        Assert.IsFalse(inventory.HasWeaponsToDeploy)
        Assert.IsTrue(inventory.HasWarheads)
        Assert.IsTrue(inventory.HasDefensesToDeploy)

        Dim bombersOnly As New Inventory
        bombersOnly.Bombers = 1
        ' Bombers count as a weapon to deploy, but not as a warhead or a defense.
        Assert.IsTrue(bombersOnly.HasWeaponsToDeploy)
        Assert.IsFalse(bombersOnly.HasWarheads)
        Assert.IsFalse(bombersOnly.HasDefensesToDeploy)
    End Sub

    <Test()> _
    Public Sub Warhead_damage_stays_in_the_range_of_its_size()
        ' NUnit's InRange includes both ends, so for example Small may give exactly 15 or exactly
        ' 20, and None must give exactly 0.
        Dim ranges As New Dictionary(Of MissileAndWarheadTypes, Integer()) From {
            {MissileAndWarheadTypes.Small, New Integer() {15, 20}},
            {MissileAndWarheadTypes.Medium, New Integer() {20, 35}},
            {MissileAndWarheadTypes.Large, New Integer() {30, 65}},
            {MissileAndWarheadTypes.ExtraLarge, New Integer() {60, 100}},
            {MissileAndWarheadTypes.None, New Integer() {0, 0}}}
        For Each range As KeyValuePair(Of MissileAndWarheadTypes, Integer()) In ranges
            ' Two hundred draws per size make a value outside its range very unlikely to go
            ' unnoticed.
            For i As Integer = 1 To 200
                Assert.That(WarheadDamageProvider.CalculateDamage(range.Key), [Is].InRange(range.Value(0), range.Value(1)), range.Key.ToString())
            Next
        Next
    End Sub

    <Test()> _
    Public Sub A_city_is_hit_on_its_large_city_box_edges_included()
        ' Health is set low, yet the hit box still uses the large city sprite's width and height
        ' from the city's position.
        Dim city As New City(New Drawing.Point(100, 50))
        city.Health = 5
        Assert.IsTrue(city.IntersectsWithPoint(New Drawing.Point(100, 50)))
        ' The far corner, at the position plus the full width and height, still counts as a hit,
        ' so both edges are included.
        Assert.IsTrue(city.IntersectsWithPoint(New Drawing.Point(100 + CitySprites.LargeCity.Width, 50 + CitySprites.LargeCity.Height)))
        Assert.IsFalse(city.IntersectsWithPoint(New Drawing.Point(99, 60)))
        ' This point is one pixel below the bottom edge.
        Assert.IsFalse(city.IntersectsWithPoint(New Drawing.Point(110, 51 + CitySprites.LargeCity.Height)))
    End Sub

End Class
