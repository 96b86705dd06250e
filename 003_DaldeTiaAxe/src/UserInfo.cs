/*
 * Holds an integer and a start flag; every constructor sets start to true except the two-argument
 * one.
 */
using System;
 
namespace DaldeTia.Axe
{
    public class UserInfo
    {
        internal int data;
        internal bool start;
        internal UserInfo(String value_)
        {
            int tmp;
            // Text that is not an Int32 falls back to 1000, so "abc" gives data 1000.
            if (Int32.TryParse(value_, out tmp) == true)
                Init(tmp, true);
            else
                Init(1000, true);
        }
        internal UserInfo(int value_)
        {
            Init(value_, true);
        }
        internal UserInfo(int value_, bool start_)
        {
            Init(value_, start_);
        }
        internal void Init(int value_,bool start_)
        {
            data = value_;
            start = start_;
        }
    }
}
