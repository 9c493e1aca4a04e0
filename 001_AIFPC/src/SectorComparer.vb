''' <summary>
''' Orders a sector's crossings by entry time before SaveFile writes them.
''' </summary>
Public Class SectorComparerFSX
    Implements IComparer(Of structSector_CrossingFSX)

    Public Function Compare(ByVal x As structSector_CrossingFSX, ByVal y As structSector_CrossingFSX) As Integer Implements IComparer(Of structSector_CrossingFSX).Compare
        Return ByteTimeToTimeFSX(x.SectorEntryTime).CompareTo(ByteTimeToTimeFSX(y.SectorEntryTime))
    End Function
End Class

''' <summary>
''' FS9 version of SectorComparerFSX.
''' </summary>
Public Class SectorComparerFS9
    Implements IComparer(Of structSector_CrossingFS9)

    Public Function Compare(ByVal x As structSector_CrossingFS9, ByVal y As structSector_CrossingFS9) As Integer Implements IComparer(Of structSector_CrossingFS9).Compare
        Return ByteTimeToTimeFS9(x.SectorEntryTime).CompareTo(ByteTimeToTimeFS9(y.SectorEntryTime))
    End Function
End Class
