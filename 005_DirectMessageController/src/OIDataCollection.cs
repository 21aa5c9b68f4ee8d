/*
 * Keeps one process-wide Hashtable from Int64 keys to OIDetail records. The table is created by
 * GetDataCollectionInstance or by the first AddValueInCollection, and an add for an existing key
 * replaces its record. Only long keys match, since keys are boxed as Int64.
 */
using System;
using System.Collections;

namespace DirectMessageController
{
    public static class OIDataCollection
    {
        static Hashtable mobjOICollection;
        public static Hashtable GetDataCollectionInstance()
        {
            if (mobjOICollection == null)
            {
                mobjOICollection = new Hashtable();
            }
            return mobjOICollection;
        }

        public static void AddValueInCollection(Int64 pintKey, OIDetail pobjValue)
        {
            if (mobjOICollection != null)
            {
                if (mobjOICollection.ContainsKey(pintKey))
                {
                    mobjOICollection[pintKey] = pobjValue;
                }
                else
                {
                    mobjOICollection.Add(pintKey, pobjValue);
                }
            }
            else
            {
                mobjOICollection = new Hashtable();
                AddValueInCollection(pintKey, pobjValue);
            }
        }

        /// <summary>
        /// The Hashtable indexer returns null for a missing key, so the result is null both for an
        /// unknown key and when the table was never created.
        /// </summary>
        public static OIDetail GetValueFromCollection(Int64 pintKey)
        {
            if (mobjOICollection != null)
            {
                return (OIDetail)mobjOICollection[pintKey];
            }
            return null;
        }
    }

    public class OIDetail
    {
        public int OpenInterestQty;
        public Int64 OpenInterestValue;
        public Int32 OpenInterestChange;
    }

}
