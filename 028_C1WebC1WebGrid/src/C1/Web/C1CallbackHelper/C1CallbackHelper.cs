/*
 * Declares internal callback contracts: a state with mode, target and argument, a value with an
 * enabled flag and display name, and the two-value CallbackKind.
 */
namespace C1.Web.C1CallbackHelper
{
    internal interface ICallbackState
    {
        CallbackKind Mode { get; set; }
        string Target { get; set; }
        string Argument { get; set; }
    }

    internal enum CallbackKind
    {
        First = 0,
        Second = 1
    }

    internal interface ICallbackValue
    {
        object Value { get; set; }
        bool Enabled { get; }
        string GetDisplayName();
    }
}
