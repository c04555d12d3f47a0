/*
 * Callback signature that receives the intercepted route and the exception raised while handling
 * it.
 */
using System;

namespace NewCatalogue.Desktop.CatalogueModule.NCCommunication.NCToDesktop
{
    public delegate void HandleInterceptionExceptionDelegate(string interceptedRoute, Exception exception);
}
