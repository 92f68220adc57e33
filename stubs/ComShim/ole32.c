/* Stand-in for Windows' ole32.dll (COM activation), which Mono on Linux lacks.
 * Mono's System.__ComObject calls CoCreateInstance from ole32.dll when the code creates a COM class
 * (`New SomeClass()` of an interop coclass, or Activator.CreateInstance(Type.GetTypeFromCLSID(...))).
 * Built as libole32.so (the name Mono probes for "ole32.dll"); found through LD_LIBRARY_PATH.
 * It calls ComShim.ClassFactory.CreateInstance in ComShim.dll beside it, through Mono's embedding API
 * of the running process, which makes the stand-in class registered under that CLSID and hands back
 * a COM pointer for the interface asked for (Mono's COM callable wrapper, behind a proxy). */
#define _GNU_SOURCE
#include <dlfcn.h>
#include <stdio.h>
#include <stdint.h>
#include <string.h>
#include <stdlib.h>
typedef void MonoDomain; typedef void MonoAssembly; typedef void MonoImage; typedef void MonoClass; typedef void MonoMethod; typedef void MonoObject; typedef void MonoString;
typedef struct { uint32_t d1; uint16_t d2, d3; uint8_t d4[8]; } GUID;

/* A forwarding proxy: a COM object whose every method jumps to the same slot of the wrapped object.
 * Mono hands a pointer to one of its own COM callable wrappers straight back as the managed object
 * (no RCW, so Marshal.ReleaseComObject refuses it); through a proxy the caller gets a real RCW, as it
 * would from a COM server. QueryInterface wraps what it returns as well. x86-64 System V: `this` in rdi. */
typedef struct { void **vtbl; void *inner; } Proxy;
__asm__(
  ".macro COMSHIM_THUNK n\n"
  "  .text\n"
  "comshim_thunk_\\n:\n"
  "  mov 8(%rdi), %rdi\n"
  "  mov (%rdi), %rax\n"
  "  jmp *(8*\\n)(%rax)\n"
  ".endm\n"
  ".irp n,1,2,3,4,5,6,7,8,9,10,11,12,13,14,15,16,17,18,19,20,21,22,23,24,25,26,27,28,29,30,31,32,33,34,35,36,37,38,39,40,41,42,43,44,45,46,47,48,49,50,51,52,53,54,55,56,57,58,59,60,61,62,63\n  COMSHIM_THUNK \\n\n.endr\n"
  "  .data\n  .balign 8\n"
  "comshim_thunks:\n"
  ".irp n,1,2,3,4,5,6,7,8,9,10,11,12,13,14,15,16,17,18,19,20,21,22,23,24,25,26,27,28,29,30,31,32,33,34,35,36,37,38,39,40,41,42,43,44,45,46,47,48,49,50,51,52,53,54,55,56,57,58,59,60,61,62,63\n  .quad comshim_thunk_\\n\n.endr\n"
  "  .text\n");
extern void *comshim_thunks[63] __asm__("comshim_thunks");
static void *proxy_vtbl[64];

void *ComShimWrap(void *inner);

static int proxy_query_interface(Proxy *p, const GUID *iid, void **ppv) {
  int (*qi)(void *, const GUID *, void **) = ((void ***)p->inner)[0][0];
  void *found = NULL;
  int hr = qi(p->inner, iid, &found);
  *ppv = hr == 0 && found ? ComShimWrap(found) : NULL;
  return hr;
}

/* The proxy keeps its reference to the wrapped object for the life of the process: a finalizer that
 * released it while the program's application domain unloads would call into that domain. */
static unsigned int proxy_add_ref_release(Proxy *p) { return 1; }

void *ComShimWrap(void *inner) {
  if (!inner) return NULL;
  if (!proxy_vtbl[0]) {
    for (int i = 3; i < 64; i++) proxy_vtbl[i] = comshim_thunks[i - 1];
    proxy_vtbl[0] = (void *)proxy_query_interface;
    proxy_vtbl[1] = proxy_vtbl[2] = (void *)proxy_add_ref_release;
  }
  Proxy *p = malloc(sizeof *p);
  p->vtbl = proxy_vtbl;
  p->inner = inner;
  return p;
}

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
  *ppv = ComShimWrap(*(void **)((void *(*)(MonoObject *))sym("mono_object_unbox"))(r));
  return *ppv ? 0 : 0x80040154;
}
