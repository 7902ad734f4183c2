namespace CU2019.My
{
    internal static class MyProject
    {
        // The default instance of each form that the program opens by its name.
        internal static class Forms
        {
            private static CU2019.frmRicerca m_frmRicerca;

            // Made anew once the last one is closed and disposed.
            internal static CU2019.frmRicerca frmRicerca
            {
                get
                {
                    if (m_frmRicerca == null || m_frmRicerca.IsDisposed)
                        m_frmRicerca = new CU2019.frmRicerca();
                    return m_frmRicerca;
                }
            }
        }
    }
}
