/*
 * Holds an imported animation timeline as a main sequence of effects and a list of interactive
 * effect groups; the converter reads the main sequence.
 */
#region Using Directives

using System;
using System.Collections.Generic;
using Microsoft.Office.Interop.PowerPoint;

#endregion

namespace NordeDor.PowerPointImport
{
	public class NordeDorIntermediateAnimationTimeLine : IDisposable
	{
		#region Public Members

		public NordeDorAnimationSequence InteractiveSequences = new NordeDorAnimationSequence ();

		public NordeDorAnimationGroupCollection MainSequence = new NordeDorAnimationGroupCollection ();
        #endregion

        #region Dispose Method
        /// <summary>
        /// Only drops the references; afterwards ContainsSupportedAnimationEffects returns false.
        /// </summary>
        public void Dispose()
        {
            if(InteractiveSequences != null)
            {
                InteractiveSequences = null;
            }
            if(MainSequence != null)
            {
                MainSequence = null;
            }
            
        }

        #endregion

        #region Public Methods

        /// <summary>
        /// Removes effects whose UniqueID equals AnimationsConverter.DiscardedAnimationGuid,
        /// keeping the rest in order inside the same list instance, then reports whether any
        /// remain. Errors during filtering are swallowed, and the count check still runs.
        /// </summary>
        public bool ContainsSupportedAnimationEffects()
        {
            try
            {
                NordeDorAnimationGroupCollection tmpList = new NordeDorAnimationGroupCollection();
                if(MainSequence != null)
                {
                    foreach(NordeDorAnimationEffect inAnimationEffect in MainSequence)
                    {
                        if(inAnimationEffect.UniqueID != NordeDor.PowerPointImport.AnimationsConverter.DiscardedAnimationGuid)
                        {
                            tmpList.Add(inAnimationEffect);
                        }
                    }
                    MainSequence.Clear();
                    MainSequence.AddRange(tmpList.ToArray());
                }
            }
            catch
            {
            }
            return MainSequence != null && MainSequence.Count > 0;
        }
        #endregion
    }
}
