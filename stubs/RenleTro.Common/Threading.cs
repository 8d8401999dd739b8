// Stand-in for the maker's RenleTro.Threading library (ThreadManager, BlockingQueue<T>):
// only the members 002..005 call. No registry serves the original.
using System;
using System.Collections.Generic;
using System.Diagnostics;
using System.Threading;

namespace RenleTro.Threading
{
    /// <summary>Runs ThreadMain on its own background thread; Shutdown signals ShutdownEvent, which ThreadMain watches.</summary>
    public abstract class ThreadManager
    {
        private readonly ManualResetEvent mShutdownEvent = new ManualResetEvent(false);
        private Thread mThread;

        protected ThreadManager() { }

        public virtual string Name { get { return GetType().Name; } }

        protected ManualResetEvent ShutdownEvent { get { return mShutdownEvent; } }

        protected abstract void ThreadMain();

        public void Start()
        {
            mShutdownEvent.Reset();
            mThread = new Thread(ThreadMain) { Name = Name, IsBackground = true };
            mThread.Start();
        }

        public void Shutdown()
        {
            mShutdownEvent.Set();
        }

        /// <summary>Waits for the thread to end; -1 waits forever. True when it has ended (or never started).</summary>
        public bool WaitForShutdown(int timeoutMs)
        {
            Thread t = mThread;
            return t == null || t.Join(timeoutMs);
        }

        /// <summary>Signals every manager, then waits for all of them within timeoutMs in total.</summary>
        public static bool ShutdownThreads(int timeoutMs, params ThreadManager[] managers)
        {
            foreach (ThreadManager m in managers)
                if (m != null) m.Shutdown();
            Stopwatch sw = Stopwatch.StartNew();
            bool all = true;
            foreach (ThreadManager m in managers)
            {
                if (m == null) continue;
                int left = timeoutMs < 0 ? -1 : Math.Max(0, timeoutMs - (int)sw.ElapsedMilliseconds);
                all &= m.WaitForShutdown(left);
            }
            return all;
        }
    }

    /// <summary>Bounded FIFO queue shared between threads. WaitDequeue is signalled while items wait.</summary>
    public class BlockingQueue<T>
    {
        private readonly Queue<T> mQueue = new Queue<T>();
        private readonly int mMaxSize;
        private readonly ManualResetEvent mWaitDequeue = new ManualResetEvent(false);

        public BlockingQueue(int maxSize)
        {
            mMaxSize = maxSize;
        }

        public WaitHandle WaitDequeue { get { return mWaitDequeue; } }

        public int Count { get { lock (mQueue) return mQueue.Count; } }

        public bool IsEmpty { get { return Count == 0; } }

        public bool IsFull { get { return Count >= mMaxSize; } }

        /// <summary>Adds an item, waiting while the queue is full.</summary>
        public void Enqueue(T item)
        {
            lock (mQueue)
            {
                while (mQueue.Count >= mMaxSize) Monitor.Wait(mQueue);
                mQueue.Enqueue(item);
                mWaitDequeue.Set();
                Monitor.PulseAll(mQueue);
            }
        }

        /// <summary>Removes the oldest item, waiting while the queue is empty.</summary>
        public T Dequeue()
        {
            lock (mQueue)
            {
                while (mQueue.Count == 0) Monitor.Wait(mQueue);
                T item = mQueue.Dequeue();
                if (mQueue.Count == 0) mWaitDequeue.Reset();
                Monitor.PulseAll(mQueue);
                return item;
            }
        }

        /// <summary>The oldest item, left in the queue. Throws when empty.</summary>
        public T Peek()
        {
            lock (mQueue) return mQueue.Peek();
        }
    }
}
