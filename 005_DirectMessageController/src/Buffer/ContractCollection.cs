/*
 * Keeps one process-wide Hashtable that maps Int64 keys to int values. The table is created by
 * GetDataCollectionInstance or by the first AddValueInCollection, whichever runs first. A write
 * overwrites any value already stored under its key. Keys are boxed as Int64, so code that uses
 * the table directly must look up with long keys; a boxed int of the same number does not match.
 */
using System;
using System.Collections;

namespace DirectMessageController.Buffer
{
    public static class ContractCollection
    {
        static Hashtable mobjContractCollection;
        public static Hashtable GetDataCollectionInstance()
        {
            if (mobjContractCollection == null)
            {
                mobjContractCollection = new Hashtable();
            }
            return mobjContractCollection;
        }

        public static void AddValueInCollection(Int64 pintKey, int pobjValue)
        {
            if (mobjContractCollection != null)
            {
                if (mobjContractCollection.ContainsKey(pintKey))
                {
                    mobjContractCollection[pintKey] = pobjValue;
                }
                else
                {
                    mobjContractCollection.Add(pintKey, pobjValue);
                }
            }
            else
            {
                mobjContractCollection = new Hashtable();
                // The recursive call finds the new table and takes the add branch, so it recurses
                // at most once.
                AddValueInCollection(pintKey, pobjValue);
            }
        }

        /// <summary>
        /// If the table was never created, or holds no value for the key, the result is 1.
        /// </summary>
        public static int GetValueFromCollection(Int64 pintKey)
        {
            if (mobjContractCollection != null && mobjContractCollection.ContainsKey(pintKey))
            {
                return (int)mobjContractCollection[pintKey];
            }
            return 1;
        }
    }
}
