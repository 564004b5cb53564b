/*
 * An EventArgs that carries one value of type T, set only in the constructor.
 */
using System;

namespace Tools
{
    class OneParamEventArgs<T> : EventArgs
    {
        public T Data1 {
            get;
            private set;
        }

        public OneParamEventArgs(T data1)
        {
            this.Data1 = data1;
        }
    }

}
