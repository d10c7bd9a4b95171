using System;
using System.Collections.Generic;

namespace NordeDor.Monitor.Util
{
    /// <summary>
    /// Hands out items made by a factory and keeps up to <c>size</c> returned items for reuse.
    /// </summary>
    public class Pool<T>
    {
        private readonly Func<T> create;
        private readonly int size;
        private readonly Stack<T> free = new Stack<T>();
        private readonly object sync = new object();

        public Pool(Func<T> create, int size)
        {
            this.create = create;
            this.size = size;
        }

        public T Get()
        {
            lock (sync)
            {
                if (free.Count > 0)
                    return free.Pop();
            }
            return create();
        }

        /// <summary>
        /// Keeps the item for the next Get while the pool has room; a full pool drops it.
        /// </summary>
        public void Return(T item)
        {
            lock (sync)
            {
                if (free.Count < size)
                    free.Push(item);
            }
        }
    }
}
