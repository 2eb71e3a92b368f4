' Shows a player's stock of weapons as six white text lines, one per weapon family, stacked 10
' pixels apart from (300,490) down to (300,540). ShowInventory rewrites the text from an Inventory
' and Draw blits the lines. Draw therefore shows empty lines until ShowInventory has run at least
' once.
Imports SdlDotNet.Graphics
Imports SdlDotNet.Graphics.Sprites
Imports System.Drawing

Public Class InventoryDisplayPanel
    Implements IControl

    Private SmallMissilesAndWarheadsText As TextSprite
    Private MediumMissilesAndWarheadsText As TextSprite
    Private LargeMissilesAndWarheadsText As TextSprite
    Private ExtraLargeMissilesAndWarheadsText As TextSprite
    Private AntiAirAndAntiMissileText As TextSprite
    Private BomberText As TextSprite

    ''' <summary>
    ''' All six lines share one extra-small font and start with empty text.
    ''' </summary>
    Public Sub New()
        Dim tempFont As SdlDotNet.Graphics.Font = FontFactory.PlainExtraSmall()
        Me.SmallMissilesAndWarheadsText = New TextSprite("", tempFont, Color.White, True, New Point(300, 490))
        Me.MediumMissilesAndWarheadsText = New TextSprite("", tempFont, Color.White, True, New Point(300, 500))
        Me.LargeMissilesAndWarheadsText = New TextSprite("", tempFont, Color.White, True, New Point(300, 510))
        Me.ExtraLargeMissilesAndWarheadsText = New TextSprite("", tempFont, Color.White, True, New Point(300, 520))
        Me.AntiAirAndAntiMissileText = New TextSprite("", tempFont, Color.White, True, New Point(300, 530))
        Me.BomberText = New TextSprite("", tempFont, Color.White, True, New Point(300, 540))
    End Sub
    ''' <summary>
    ''' Each paired line reads count/count, with missiles before warheads or anti-aircraft before
    ''' anti-missile; for example, 3 small missiles and 2 small warheads give "3/2 Small
    ''' Missiles/Warheads". The bomber line carries one count, and nothing is drawn here.
    ''' </summary>
    Public Sub ShowInventory(ByVal inventoryToDisplay As Inventory)
        Me.SmallMissilesAndWarheadsText.Text = inventoryToDisplay.SmallMissiles & "/" & inventoryToDisplay.SmallWarheads & " Small Missiles/Warheads"
        Me.MediumMissilesAndWarheadsText.Text = inventoryToDisplay.MediumMissiles & "/" & inventoryToDisplay.MediumWarheads & " Medium Missiles/Warheads"
        Me.LargeMissilesAndWarheadsText.Text = inventoryToDisplay.LargeMissiles & "/" & inventoryToDisplay.LargeWarheads & " Large Missiles/Warheads"
        Me.ExtraLargeMissilesAndWarheadsText.Text = inventoryToDisplay.ExtraLargeMissiles & "/" & inventoryToDisplay.ExtraLargeWarheads & " Extra Large Missiles/Warheads"
        Me.AntiAirAndAntiMissileText.Text = inventoryToDisplay.AntiAircraft & "/" & inventoryToDisplay.AntiMissile & " Anti-Aircraft/Anti-Missile"
        Me.BomberText.Text = inventoryToDisplay.Bombers & " Bombers"
    End Sub
   
    ''' <summary>
    ''' Draws the text as last set, so ShowInventory must be called again after the inventory
    ''' changes.
    ''' </summary>
    Public Sub Draw(ByRef display As Surface) Implements IControl.Draw
        display.Blit(Me.SmallMissilesAndWarheadsText)
        display.Blit(Me.MediumMissilesAndWarheadsText)
        display.Blit(Me.LargeMissilesAndWarheadsText)
        display.Blit(Me.ExtraLargeMissilesAndWarheadsText)
        display.Blit(Me.AntiAirAndAntiMissileText)
        display.Blit(Me.BomberText)
    End Sub
End Class
