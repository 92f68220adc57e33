using System;

namespace C1.Util.Licensing
{
    [AttributeUsage(AttributeTargets.All, Inherited = false)]
    internal class C1AboutNameAttribute : System.Attribute
    {
        private string _aboutName;

        public C1AboutNameAttribute(string aboutName)
        {
            _aboutName = aboutName;
        }

        public string AboutName
        {
            get { return _aboutName; }
        }
    }
}
