/*
 * Stand-in for the HyperDoc host's native toolkits (the BTL_, BRA_, CDC_ and VDB_ entry points
 * that Hdoc.vb and Spots.vb call through NativeMethods). They register the calling program with
 * the host, which is not here, so every call succeeds and does nothing else.
 * Built by the build into bin/libtsltoolkit.so, where Mono looks for the library "tsltoolkit".
 */
#include <stdint.h>

int BTL_Register(int reserved) { (void)reserved; return 1; }
int BTL_UnRegister(int reserved) { (void)reserved; return 1; }
int BTL_SetIniFileName(const char *ini_file) { (void)ini_file; return 1; }
int BTL_SetAppName(const char *app_name) { (void)app_name; return 1; }
int BRA_Register(intptr_t instance) { (void)instance; return 1; }
int BRA_UnRegister(intptr_t instance) { (void)instance; return 1; }
int CDC_Register(intptr_t instance) { (void)instance; return 1; }
int CDC_UnRegister(intptr_t instance) { (void)instance; return 1; }
int VDB_Register(intptr_t instance) { (void)instance; return 1; }
int VDB_UnRegister(intptr_t instance) { (void)instance; return 1; }
void VDB_SetEditionFlags(unsigned flags) { (void)flags; }
