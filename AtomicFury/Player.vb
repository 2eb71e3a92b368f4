''' <summary>
''' Holds one player's state: number, cities, command center, inventory and which weapons or
''' defences are deployed. The deployment setters copy each flag onto the CommandCenter, so the two
''' stay in step as long as callers go through the properties. The Can checks and BestAvailable
''' methods read the inventory and the deployed missile size, and Game's ComputerTurn relies on them
''' to choose what to do. A player counts as dead once its cities are gone, and Game skips that
''' player's turns.
''' </summary>
Public Class Player
    Public PlayerNumber As Integer
    Public Avatar As Avatar
    Public HumanControlled As Boolean = False
    Public Cities As CityCollection
    Public CommandCenter As CommandCenter
    Public Status As PlayerStatus = PlayerStatus.Waiting
    Public Inventory As Inventory = New Inventory
    Public DeployedBomber As Bomber = Nothing
    ''' <summary>
    ''' This public backing field can be assigned directly, which skips the bomber creation done in
    ''' the property setter.
    ''' </summary>
    Public _bomberDeployed As Boolean = False
    Public Property BomberDeployed() As Boolean
        Get
            Return _bomberDeployed
        End Get
        Set(ByVal value As Boolean)
            ' A bomber is created at the command center only on a change from False to True, and
            ' only when none exists. Setting False keeps DeployedBomber, so Game's
            ' BomberDestroyedByAntiAircraft sets it to Nothing itself.
            If _bomberDeployed = False And value = True Then
                If DeployedBomber Is Nothing Then
                    DeployedBomber = New Bomber(CommandCenter.Position, Me)
                End If
            End If
            _bomberDeployed = value
        End Set
    End Property


    ''' <summary>
    ''' None means no missile is ready. Game's LaunchMissile takes one missile of this size from the
    ''' inventory and then sets this back to None.
    ''' </summary>
    Private _missileDeployed As MissileAndWarheadTypes = MissileAndWarheadTypes.None
    Public Property MissileDeployed() As MissileAndWarheadTypes
        Get
            Return _missileDeployed
        End Get
        Set(ByVal value As MissileAndWarheadTypes)
            _missileDeployed = value
            ' The command center only tracks whether a missile is ready, so None maps to False and
            ' every other size maps to True.
            If value = MissileAndWarheadTypes.None Then
                CommandCenter.MissileDeployed = False
            Else
                CommandCenter.MissileDeployed = True
            End If
        End Set
    End Property

    Private _antiMissileDeployed As Boolean
    Public Property AntiMissileDeployed() As Boolean
        Get
            Return _antiMissileDeployed
        End Get
        Set(ByVal value As Boolean)
            _antiMissileDeployed = value
            CommandCenter.AntiMissileDeployed = value
        End Set
    End Property
    Private _antiAircraftDeployed As Boolean
    Public Property AntiAircraftDeployed() As Boolean
        Get
            Return _antiAircraftDeployed
        End Get
        Set(ByVal value As Boolean)
            _antiAircraftDeployed = value
            CommandCenter.AntiAircraftDeployed = value
        End Set
    End Property

    ''' <summary>
    ''' This is the test that Game's CheckForGameOver and EndTurn use to count living players and to
    ''' skip dead ones.
    ''' </summary>
    Public Function CheckIfDead() As Boolean
        Return Cities.AllCitiesDestroyed()
    End Function
    Public Sub New(ByVal playerNumber As Integer)
        Me.PlayerNumber = playerNumber
        ' Both factories are keyed by the player number. CommandCenter must be set here before any
        ' deployment setter runs, because each setter dereferences it.
        Cities = PlayerCitiesFactory.GetCitiesForPlayerNumber(playerNumber)
        CommandCenter = PlayerCommandCenterFactory.getCommandCenterForPlayerNumber(playerNumber)
    End Sub

    Public Function CanDeployBomber() As Boolean
        If Inventory.Bombers > 0 Then
            Return True
        Else
            Return False
        End If
    End Function
    Public Function CanLaunchMissile() As Boolean
        ' True when at least one warhead size in stock fits the deployed missile. With no missile
        ' deployed, every check below fails.
        If CanFireExtraLargeWarhead() Or CanFireLargeWarhead() Or CanFireMediumWarhead() Or CanFireSmallWarhead() Then
            Return True
        Else
            Return False
        End If
    End Function
    Public Function CanBomb() As Boolean
        ' A bomber can carry small, medium or large warheads whatever missile is deployed.
        ' ExtraLarge warheads alone do not allow bombing.
        If (BomberDeployed And (Inventory.SmallWarheads > 0 Or Inventory.MediumWarheads > 0 Or Inventory.LargeWarheads > 0)) Then
            Return True
        Else
            Return False
        End If
    End Function
    Public Function CanDeployWeapon() As Boolean
        If Inventory.HasWeaponsToDeploy Then
            Return True
        Else
            Return False
        End If
    End Function
    Public Function CanDeployDefense() As Boolean
        If Inventory.HasDefensesToDeploy Then
            Return True
        Else
            Return False
        End If
    End Function
    ''' <summary>
    ''' A missile takes a warhead of its own size or smaller. For example, with a Large missile
    ''' deployed and only small warheads in stock, this returns True while CanFireMediumWarhead
    ''' returns False for lack of stock.
    ''' </summary>
    Public Function CanFireSmallWarhead() As Boolean
        If Inventory.SmallWarheads > 0 And (MissileDeployed = MissileAndWarheadTypes.Small Or MissileDeployed = MissileAndWarheadTypes.Medium Or MissileDeployed = MissileAndWarheadTypes.Large Or MissileDeployed = MissileAndWarheadTypes.ExtraLarge) Then
            Return True
        Else
            Return False
        End If
    End Function
    Public Function CanFireMediumWarhead() As Boolean
        If Inventory.MediumWarheads > 0 And (MissileDeployed = MissileAndWarheadTypes.Medium Or MissileDeployed = MissileAndWarheadTypes.Large Or MissileDeployed = MissileAndWarheadTypes.ExtraLarge) Then
            Return True
        Else
            Return False
        End If
    End Function
    Public Function CanFireLargeWarhead() As Boolean
        If Inventory.LargeWarheads > 0 And (MissileDeployed = MissileAndWarheadTypes.Large Or MissileDeployed = MissileAndWarheadTypes.ExtraLarge) Then
            Return True
        Else
            Return False
        End If
    End Function
    Public Function CanFireExtraLargeWarhead() As Boolean
        If Inventory.ExtraLargeWarheads > 0 And MissileDeployed = MissileAndWarheadTypes.ExtraLarge Then
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Picks the largest warhead that fits. For example, with a Medium missile deployed and 2
    ''' ExtraLarge and 1 Small warheads in stock, ExtraLarge and Large fail on missile size, Medium
    ''' fails on a count of 0, and the result is Small.
    ''' </summary>
    Public Function BestAvailableWarheadToLaunch() As MissileAndWarheadTypes
        If CanFireExtraLargeWarhead = True Then
            Return MissileAndWarheadTypes.ExtraLarge
        ElseIf CanFireLargeWarhead = True Then
            Return MissileAndWarheadTypes.Large
        ElseIf CanFireMediumWarhead = True Then
            Return MissileAndWarheadTypes.Medium
        ElseIf CanFireSmallWarhead = True Then
            Return MissileAndWarheadTypes.Small
        Else
            Return MissileAndWarheadTypes.None
        End If
    End Function
    ''' <summary>
    ''' Counts the warheads that CanBomb counts, whatever missile is deployed; the checks stop at
    ''' Large, so ExtraLarge is never returned.
    ''' </summary>
    Public Function BestAvailableWarheadToBomb() As MissileAndWarheadTypes
        If Inventory.LargeWarheads > 0 Then
            Return MissileAndWarheadTypes.Large
        ElseIf Inventory.MediumWarheads > 0 Then
            Return MissileAndWarheadTypes.Medium
        ElseIf Inventory.SmallWarheads > 0 Then
            Return MissileAndWarheadTypes.Small
        Else
            Return MissileAndWarheadTypes.None
        End If
    End Function
    ''' <summary>
    ''' Looks only at missile stock, not at warheads. ComputerTurn deploys this size only when no
    ''' missile is deployed.
    ''' </summary>
    Public Function BestAvailableMissileToDeploy() As MissileAndWarheadTypes
        If Inventory.ExtraLargeMissiles > 0 Then
            Return MissileAndWarheadTypes.ExtraLarge
        ElseIf Inventory.LargeMissiles > 0 Then
            Return MissileAndWarheadTypes.Large
        ElseIf Inventory.MediumMissiles > 0 Then
            Return MissileAndWarheadTypes.Medium
        ElseIf Inventory.SmallMissiles > 0 Then
            Return MissileAndWarheadTypes.Small
        Else
            Return MissileAndWarheadTypes.None
        End If
    End Function
End Class
