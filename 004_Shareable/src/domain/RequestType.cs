namespace Shareable.domain
{
    /// <summary>
    /// No explicit values, so the numbers follow declaration order; reordering changes them.
    /// </summary>
    enum RequestType
    {
        GET,
        POST,
        ADD

    }
}
