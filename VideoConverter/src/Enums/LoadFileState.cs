/*
 * Serializable loading state of a file: in progress, succeeded or failed.
 */
using System;

namespace VideoConverter.Enums
{
    [Serializable]
    public enum LoadFileState
    {
        Loading,
        LoadingSuccess,
        LoadingFail,
    }
}
