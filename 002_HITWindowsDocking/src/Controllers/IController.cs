/*
 * A two-method lifecycle contract: Start and Stop, with no arguments or results.
 */
namespace HIT.Windows.Docking.Controllers
{
    public interface IController
    {
        void Start();
        void Stop();
    }
}
