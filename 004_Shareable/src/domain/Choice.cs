namespace Shareable.domain
{
    /// <summary>
    /// Explicit 0 and 1, so FIRST is also the default value.
    /// </summary>
    enum Choice
    {
        FIRST = 0,
        SECOND = 1
    }
}
