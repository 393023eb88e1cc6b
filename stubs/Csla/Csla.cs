// Stand-in for the CSLA framework: only the base classes and known types that the upload service's
// data contracts name. They carry no state, so they add nothing to the serialized contracts.
using System;

namespace Csla.Core
{
    [Serializable]
    public class MobileObject
    {
    }

    [Serializable]
    public class BindableBase : MobileObject
    {
    }
}

namespace Csla.Core.FieldManager
{
    [Serializable]
    public class FieldDataManager : Csla.Core.MobileObject
    {
    }
}

namespace Csla
{
    [Serializable]
    public class ReadOnlyBase<T> : Csla.Core.BindableBase where T : ReadOnlyBase<T>
    {
    }
}

namespace Csla.Rules
{
    [Serializable]
    public class BusinessRules : Csla.Core.MobileObject
    {
    }

    [Serializable]
    public class BrokenRule : Csla.Core.MobileObject
    {
    }

    public enum RuleSeverity
    {
        Error,
        Warning,
        Information,
        Success
    }
}
