''' <summary>
''' The part of Game that deploys a player's bomber and joins its events to the screen and to the
''' game's rules.
''' </summary>
Partial Public Class Game

    ''' <summary>
    ''' Deploying again while the bomber still flies keeps the same bomber, so its events are joined
    ''' only when the player gets a new one.
    ''' </summary>
    Public Sub DeployBomber(ByRef player As Player)
        Dim isNewBomber As Boolean = player.DeployedBomber Is Nothing
        player.BomberDeployed = True
        If isNewBomber Then
            AddHandler player.DeployedBomber.NuclearExplosion, AddressOf GameplayScreen.CreateNuclearExplosion
            AddHandler player.DeployedBomber.Explosion, AddressOf GameplayScreen.CreateExplosion
            AddHandler player.DeployedBomber.BomberDestroyedByAntiAircraft, AddressOf Me.BomberDestroyedByAntiAircraft
        End If
        GameplayScreen.AddCurrentPlayerMessageToInformation("deployed a bomber!")
        Me.EndTurn()
    End Sub

End Class
