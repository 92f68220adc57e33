using System;
using System.Web.UI;
using System.ComponentModel;

namespace C1.Web.C1WebGrid
{
    /// <summary>
    /// Base class for viewstate supporting classes.
    /// </summary>
    [EditorBrowsable(EditorBrowsableState.Never)]
    public abstract class ViewStateClass : IStateManager
    {
        private StateBag _viewState;
        private bool _isTrackingViewState = false;

        /// <summary>
        /// Initializes the new instance of the ViewStateClass class.
        /// </summary>
        /// <param name="trackViewState">True to track viewstate changes</param>
        internal ViewStateClass(bool trackViewState)
        {
            if (trackViewState)
            {
                this.TrackViewState();
            }
        }

        /// <summary>
        /// Tracking starts at once by default, so values set after construction are saved as dirty.
        /// </summary>
        internal ViewStateClass()
            : this(true)
        { }

        /// <summary>
        /// This method is used to traverse the viewstate hierarchy. If you have viewstate
        /// objects in your class override this to call <b>SetDirty</b> on all the viewstate
        /// objects.
        /// </summary>
        protected internal virtual void SetDirty()
        {
            if (this._viewState != null)
            {
                this._viewState.SetDirty(true);
            }
        }

        /// <summary>
        /// Access to track value of _isTrackingViewState
        /// </summary>
        protected bool IsTrackingViewState
        {
            get { return this._isTrackingViewState; }
        }

        /// <summary>
        /// A collection of properties sored in the viewstate. ViewState is a <see cref="StateBag">StateBag</see>.
        /// </summary>
        protected StateBag ViewState
        {
            // Created lazily. If tracking has already begun, the new bag must start tracking too,
            // or changes made to it would not be saved.
            get
            {
                if (this._viewState == null)
                {
                    this._viewState = new StateBag();
                    if (IsTrackingViewState)
                    {
                        ((IStateManager)this._viewState).TrackViewState();
                    }
                }
                return this._viewState;
            }
        }
        /// <summary>
        /// Loads a previously saved viewstate. If you don't have any viewstate objects they 
        /// you need not override this method. However, if you have your own viewstate objects
        /// call <b>LoadViewState</b> on these objects.
        /// </summary>
        /// <param name="savedState">The viewstate object to be loaded.</param>
        protected virtual void LoadViewState(Object savedState)
        {
            if (savedState != null)
            {
                ((IStateManager)this.ViewState).LoadViewState(savedState);
            }
        }

        /// <summary>
        /// Saves the dirty viewstate objects. If you don't have any viewstate objects then you
        /// need not override this method. If you have viewstate objects call <b>SaveViewState</b>
        /// ton each of the viewstate objects.
        /// </summary>
        /// <returns>An instance of a viewstate object to be saved.</returns>
        protected virtual Object SaveViewState()
        {
            // Returns null when ViewState was never touched, so nothing is persisted for an
            // untouched instance.
            if (_viewState == null)
            {
                return null;
            }
            return ((IStateManager)this._viewState).SaveViewState();
        }

        /// <summary>
        /// Starts viewstate tracking. If you have viewstate objects in your class you need to 
        /// override this method and call <b>TrackViewState</b> on the viewstate objects.
        /// </summary>
        protected virtual void TrackViewState()
        {
            // Setting the flag first means a bag created later through ViewState also starts
            // tracking.
            this._isTrackingViewState = true;
            if (this._viewState != null)
            {
                ((IStateManager)this._viewState).TrackViewState();
            }
        }

        #region IStateManager Members

        bool IStateManager.IsTrackingViewState
        {
            get { return this.IsTrackingViewState; }
        }

        void IStateManager.LoadViewState(Object savedState)
        {
            this.LoadViewState(savedState);
        }

        Object IStateManager.SaveViewState()
        {
            return this.SaveViewState();
        }

        void IStateManager.TrackViewState()
        {
            this.TrackViewState();
        }
        #endregion
    }
}
