// Stand-in for the ASP.NET Web Parts personalization provider base that Mono's System.Web lacks
// (see WebPartManager.cs): the manager loads and saves each user's layout through it.
using System;
using System.Configuration.Provider;

namespace System.Web.UI.WebControls.WebParts
{
    public abstract class PersonalizationProvider : ProviderBase
    {
        public abstract string ApplicationName { get; set; }
        public abstract PersonalizationStateInfoCollection FindState(PersonalizationScope scope, PersonalizationStateQuery query, int pageIndex, int pageSize, out int totalRecords);
        public abstract int GetCountOfState(PersonalizationScope scope, PersonalizationStateQuery query);
        public abstract int ResetState(PersonalizationScope scope, string[] paths, string[] usernames);
        public abstract int ResetUserState(string path, DateTime userInactiveSinceDate);
        protected internal abstract void LoadPersonalizationBlobs(WebPartManager webPartManager, string path, string userName, ref byte[] sharedDataBlob, ref byte[] userDataBlob);
        protected internal abstract void SavePersonalizationBlob(WebPartManager webPartManager, string path, string userName, byte[] dataBlob);
        protected internal abstract void ResetPersonalizationBlob(WebPartManager webPartManager, string path, string userName);
    }

    /// <summary>
    /// Empty here, unlike ASP.NET's PersonalizationStateQuery, which carries the path, user name
    /// and inactive-since filters of a state query.
    /// </summary>
    public sealed class PersonalizationStateQuery
    {
    }

    public sealed class PersonalizationStateInfoCollection
    {
    }
}
