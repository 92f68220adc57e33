/* Stand-in for Windows' ole32.dll (COM activation), which Mono on Linux lacks.
 * Mono's System.__ComObject calls CoCreateInstance from ole32.dll when the code creates a COM class
 * (`New SomeClass()` of an interop coclass, or Activator.CreateInstance(Type.GetTypeFromCLSID(...))).
 * Built as libole32.so (the name Mono probes for "ole32.dll"); found through LD_LIBRARY_PATH.
 * It calls ComShim.ClassFactory.CreateInstance in ComShim.dll beside it, through Mono's embedding API
 * of the running process, which makes the stand-in class registered under that CLSID and hands back
 * a COM pointer (Mono's COM callable wrapper) for the interface asked for. */
#define _GNU_SOURCE
#include <dlfcn.h>
#include <stdio.h>
#include <stdint.h>
#include <string.h>
#include <stdlib.h>
typedef void MonoDomain; typedef void MonoAssembly; typedef void MonoImage; typedef void MonoClass; typedef void MonoMethod; typedef void MonoObject; typedef void MonoString;
typedef struct { uint32_t d1; uint16_t d2, d3; uint8_t d4[8]; } GUID;
static void *sym(const char *n) { return dlsym(RTLD_DEFAULT, n); }
static MonoMethod *factory;
static void fmt(const GUID *g, char *s) {
  sprintf(s, "%08x-%04x-%04x-%02x%02x-%02x%02x%02x%02x%02x%02x", g->d1, g->d2, g->d3, g->d4[0], g->d4[1], g->d4[2], g->d4[3], g->d4[4], g->d4[5], g->d4[6], g->d4[7]);
}
int CoCreateInstance(const GUID *clsid, void *outer, uint32_t ctx, const GUID *iid, void **ppv) {
  MonoDomain *(*domain_get)(void) = sym("mono_domain_get");
  MonoDomain *d = domain_get();
  if (!factory) {
    Dl_info info; dladdr((void *)CoCreateInstance, &info);
    char path[4096]; strncpy(path, info.dli_fname, sizeof path - 32); char *slash = strrchr(path, '/'); strcpy(slash ? slash + 1 : path, "ComShim.dll");
    MonoAssembly *a = ((MonoAssembly *(*)(MonoDomain *, const char *))sym("mono_domain_assembly_open"))(d, path);
    if (!a) { fprintf(stderr, "ole32 shim: cannot load %s\n", path); return 0x80040154; }
    MonoImage *img = ((MonoImage *(*)(MonoAssembly *))sym("mono_assembly_get_image"))(a);
    MonoClass *k = ((MonoClass *(*)(MonoImage *, const char *, const char *))sym("mono_class_from_name"))(img, "ComShim", "ClassFactory");
    factory = ((MonoMethod *(*)(MonoClass *, const char *, int))sym("mono_class_get_method_from_name"))(k, "CreateInstance", 2);
  }
  char c[40], i[40]; fmt(clsid, c); fmt(iid, i);
  MonoString *(*str)(MonoDomain *, const char *) = sym("mono_string_new");
  void *args[2] = { str(d, c), str(d, i) };
  MonoObject *exc = NULL;
  MonoObject *r = ((MonoObject *(*)(MonoMethod *, void *, void **, MonoObject **))sym("mono_runtime_invoke"))(factory, NULL, args, &exc);
  if (exc || !r) { *ppv = NULL; return 0x80040154; }
  *ppv = *(void **)((void *(*)(MonoObject *))sym("mono_object_unbox"))(r);
  return *ppv ? 0 : 0x80040154;
}
