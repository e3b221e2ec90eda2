''' <summary>
''' Holds the easy, medium and strong enemy spawn intervals, each with a Previous field that records
''' a last spawn time. The Previous fields start at TimeSpan.Zero, and Update replaces only the
''' intervals, leaving the Previous fields unchanged.
''' </summary>
Public Class SpawnEnemiesStats

    'Properties
    Property StrongSpawnTime As TimeSpan
    Property MediumSpawnTime As TimeSpan
    Property EasySpawnTime As TimeSpan

    'prev spawn time
    Property PreviousStrongSpawnTime As TimeSpan
    Property PreviousMediumSpawnTime As TimeSpan
    Property PreviousEasySpawnTime As TimeSpan

    Public Sub New(ByVal easySpawntime As TimeSpan,
                   ByVal mediumSpawntime As TimeSpan,
                   ByVal strongSpawntime As TimeSpan)


        'Set the Spawnitme 
        Me.StrongSpawnTime = strongSpawntime
        Me.MediumSpawnTime = mediumSpawntime
        Me.EasySpawnTime = easySpawntime

    End Sub

    'Update Method
    Public Sub Update(ByVal easySpawntime As TimeSpan,
                      ByVal mediumSpawntime As TimeSpan,
                      ByVal strongSpawntime As TimeSpan)

        Me.StrongSpawnTime = strongSpawntime
        Me.MediumSpawnTime = mediumSpawntime
        Me.EasySpawnTime = easySpawntime
    End Sub
End Class
