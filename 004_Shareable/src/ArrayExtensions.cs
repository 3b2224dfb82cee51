namespace Shareable
{
    /// <summary>
    /// Array helpers that other parts import by name.
    /// </summary>
    public static class ArrayExtensions
    {
    }
}
