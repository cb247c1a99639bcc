namespace Solrovia.GMS_API.Partitioning
{
    /// <summary>
    /// eUndefined is -1, outside the 0-based run, so it never collides with eWhite through
    /// eNotBlack (0 to 3).
    /// </summary>
    public enum ItemColorType: int
    {
        eUndefined = -1,
        eWhite = 0x00,
	    eGrey,
	    eBlack,
	    eNotBlack,
        // Other spellings used by the callers, and the outcomes they add.
        tGreen
    }
}
