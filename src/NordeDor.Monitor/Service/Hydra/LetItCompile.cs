/*
 * Declares an empty internal class with a do-nothing constructor and no state.
 */
namespace NordeDor.Monitor.Service.Hydra
{
    class LetItCompile
    {
        public LetItCompile()
        {
        }
    }
}
