/*
 * Marks a property with a boolean state flag, set by the constructor and changeable through State.
 */
using System;
 
namespace DaldeTia.Axe
{
    [AttributeUsage(AttributeTargets.Property, Inherited = false, AllowMultiple = true)]
    internal class MiInitAttribute : Attribute
    {
        private bool _state;
        public bool State
        {
            get { return _state; }
            set { _state = value; }
        }
        public MiInitAttribute(bool state_)
        {
            _state = state_;
        }
    }
}
