namespace WindowsMobile
{
    /// <summary>
    /// The TAPI line message of a TapiArgs, numbered as TAPI numbers LINE_CALLINFO and
    /// LINE_CALLSTATE.
    /// </summary>
    public enum TapiMessage
    {
        UnKnown = -1,
        tapicallInfo = 1,
        LineCallState = 2
    }
}
