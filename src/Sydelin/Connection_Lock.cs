/*
 * Guards a connection with a one-slot SemaphoreSlim. Enter waits up to one second and returns ""
 * on success or an error message otherwise, and Leave gives the slot back. The name passed to
 * Enter is kept only for debug output about who holds the lock.
 */
using System;
using System.Diagnostics;
using System.Threading;

namespace Sydelin
{
    // Create a lock instance: senses who it is
    // enter: take the lock: return "" or an error message: sets who is using it
    // exit: release the lock
    internal class Connection_Lock
    {
        public Connection_Lock()
        {
            // An initial and maximum count of 1 makes this mutual exclusion, so a count of 0 means
            // the lock is held.
            sem = new SemaphoreSlim(1,1);
            refcount = 0;
            oldname = "";
            Debug("Lock: Created");

        }
        SemaphoreSlim sem;
        private void Debug(string s)
        {
            if(Globals.DebugOn)
            {
                string head = Thread.CurrentThread.Name;
                Console.WriteLine(head+s);
            }
        }
        private int timeout = 1000;
        private int refcount;
        private string oldname;
        public string Enter(string cls_name)
        {
                if(sem.CurrentCount == 0) Debug(cls_name + "Lock: Already taken by: "+oldname);
                bool result = sem.Wait(timeout);

                if(result==false)
                {
                    Debug(cls_name + "Lock: Timeout" );
                    return("Error: timeout waiting for lock");
                }
                refcount++;
                if(sem.CurrentCount != 0)
                {
                    Debug(cls_name + "Lock: Error: Not zero");
                    sem.Release();
                    return("Error: lock count not zero");
                }

                oldname = cls_name;
                return("");
        }

        /// <summary>
        /// Releases only when the count is 0, so a second Leave logs instead of pushing the count
        /// past its maximum of 1. It does not check which caller took the lock.
        /// </summary>
        public void Leave(string cls_name)
        {
            int c = sem.CurrentCount;
            if(c==0)
            {
                sem.Release();
                refcount --;
            }
            else
                Debug(cls_name + "Lock: Error: released twice!");
        }
    }
}
