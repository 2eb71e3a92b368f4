Public Enum GameState
    MainMenu
    CharacterSelect
    Playing
    GameOver
    Quit
End Enum

''' <summary>
''' Sizes of missiles and warheads, smallest first; None means no missile or warhead.
''' </summary>
Public Enum MissileAndWarheadTypes
    None
    Small
    Medium
    Large
    ExtraLarge
End Enum

Public Enum PlayerStatus
    Waiting
End Enum

''' <summary>
''' How a leader on the character select screen is taken.
''' </summary>
Public Enum SelectionType
    NotSelected
    Human
    Computer
End Enum

''' <summary>
''' What a click on a city does on the gameplay screen; None while no pick is pending.
''' </summary>
Public Enum TargetSelectionType
    None
    LaunchingMissile
    LaunchingBomber
    Propaganda
End Enum

Public Enum Orientation
    Up
    Down
    Left
    Right
End Enum

Public Enum BomberStatus
    AwaitingOrders
    Bombing
End Enum
