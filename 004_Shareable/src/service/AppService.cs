namespace Shareable.service
{
    /// <summary>
    /// The application service that AppServiceRegistry holds.
    /// </summary>
    internal class AppService
    {
    }
}
