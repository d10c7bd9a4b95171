using System;
using System.Threading;

namespace NordeDor.PowerPointImport
{
  public static class RetryExtension
  {
		/// <summary>
		/// Runs the action once plus up to numRetries retries. The wait grows linearly: with
		/// retryTimeout 100, the waits are 100, 200, 300 ms. The last failure is rethrown.
		/// </summary>
		public static T RetryAction<T>(this Func<T> action, int numRetries, int retryTimeout)
    {
      T result = default(T);

      if (action == null)
        throw new ArgumentNullException("action");

      bool success = false;
      int numberOfTry = 1;

      do
      {
        try
        {
          result = action();
          success = true;
        }
        catch
        {
          // With no retries left, the original exception is rethrown rather than returning
          // default(T).
          if (numRetries <= 0)
            throw; // avoid silent failure

          Thread.Sleep(retryTimeout * numberOfTry); // wait for retryTimeout milliseconds * numberOfTry(1, 2, etc) before retrying x times.
          numberOfTry++;
        }
      } while (numRetries-- > 0 && !success);

			return result;
    }


		/// <summary>
		/// Same retry rule as the generic overload, for actions that return no value.
		/// </summary>
		public static void RetryAction(Action action, int numRetries, int retryTimeout)
		{
			if (action == null)
				throw new ArgumentNullException("action");

			bool success = false;
			int numberOfTry = 1;

			do
			{
				try
				{
					action();
					success = true;
				}
				catch
				{
					if (numRetries <= 0)
						throw; // avoid silent failure

					Thread.Sleep(retryTimeout * numberOfTry); // wait for retryTimeout milliseconds * numberOfTry(1, 2, etc) before retrying x times.
					numberOfTry++;
				}
			} while (numRetries-- > 0 && !success);
		}
	}

}
