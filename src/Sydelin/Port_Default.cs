/*
 * Base port in which every IPort operation throws NotImplementedException, so a derived port has
 * to override each operation it uses. Dispose calls CleanUp(true), which calls Close once and then
 * sets the disposed flag, so later calls skip it.
 */
using System;
using System.Collections.Generic;

namespace Sydelin
{
    internal class Port_Default : IPort
    {
        private bool disposed = false;

        #region Interface methods - these need to be overridden in the derived classes

        public virtual List<string> Enumerate()
        {
            throw (new NotImplementedException());
        }

        public virtual ReturnCodes Open(string deviceName)
        {
            throw (new NotImplementedException());
        }

        public virtual bool Close()
        {
            throw (new NotImplementedException());
        }

        public virtual bool Attached()
        {
            throw (new NotImplementedException());
        }

        public virtual bool Wait()
        {
            throw (new NotImplementedException());
        }

        public virtual void Flush()
        {
            throw (new NotImplementedException());
        }

        public virtual int Read(ref byte[] Data, int offset, int Length, int Timeout)
        {
            throw (new NotImplementedException());
        }

        public virtual bool Write(byte[] Data, int offset, int Length, int Timeout)
        {
            throw (new NotImplementedException());
        }

        #endregion  // Interface methods - these need to be overridden in the derived classes

        #region Dispose stuff

        protected virtual void CleanUp(bool disposing)
        {
            if (!disposed)
            {
                if (disposing)
                {
                    // This calls the virtual Close, so a derived port that does not override it
                    // makes Dispose throw NotImplementedException.
                    Close();
                }
            }
            // The flag is set only after Close returns; if Close throws, it stays false and a
            // later Dispose tries again.
            disposed = true;
        }

        public virtual void Dispose()
        {
            CleanUp(true);
        }

        #endregion
    }
}
