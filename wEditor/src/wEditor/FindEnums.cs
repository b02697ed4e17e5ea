/// <summary>
/// The search state of Finder: START rebuilds the match list on the next step, NEXT steps
/// through the stored matches.
/// </summary>
internal enum FindMode
{
    START,
    NEXT
}

/// <summary>
/// Direction of the result cursor of a FindResultCollection.
/// </summary>
public enum FindDirection
{
    UP,
    DOWN
}
