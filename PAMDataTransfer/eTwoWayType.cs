namespace PAMDataTransfer.TwoWay
{
    /// <summary>
    /// The kind of a two-way packet sent to a unit (cTwoWayMgr.SaveTwoWayPacket); no caller names a kind yet.
    /// </summary>
    public enum eTwoWayType
    {
    }
}
