/*
 * Not a stand-in: a lock for Mono's System.Drawing library, libgdiplus, which is not safe to call
 * from several threads at once. ORION runs each meter's window on its own thread: text drawn by
 * two windows at once corrupts the Pango font map all threads share (Pango warnings, then a crash
 * or a stalled window), and drawing on one thread while another thread, or the finalizer, frees
 * GDI+ objects corrupts the heap (seen under Mono; GDI+ on Windows has no such limit).
 * Built into libgdiplus-lock.so, which needs libgdiplus, and mapped in place of it by a Mono
 * config (MONO_CONFIG, see .ci/run): every Gdip call that names.h lists (libgdiplus's own Gdip
 * exports, listed by .ci/run with nm) runs one at a time, then returns what libgdiplus returned.
 * x86-64 only: one trampoline passes any call on, its registers and stack arguments unchanged.
 */
#define _GNU_SOURCE
#include <dlfcn.h>
#include <pthread.h>

static pthread_mutex_t lock = PTHREAD_RECURSIVE_MUTEX_INITIALIZER_NP;

__attribute__((visibility("hidden"), used)) void gdiplus_lock_enter(void) { pthread_mutex_lock(&lock); }
__attribute__((visibility("hidden"), used)) void gdiplus_lock_leave(void) { pthread_mutex_unlock(&lock); }
__attribute__((visibility("hidden"), used)) void *gdiplus_lock_real(const char *name) { return dlsym(RTLD_NEXT, name); }

/* %r11 points at the call's slot {libgdiplus's function, its name}. The frame keeps the argument
 * registers (-8 to -192) and a copy of the caller's first 16 stack words (at %rsp), where the
 * real function looks for its stack arguments. */
__asm__(
    ".text\n"
    "gdiplus_lock_call:\n  .cfi_startproc\n"
    "  push %rbp\n  .cfi_def_cfa_offset 16\n  .cfi_offset %rbp, -16\n  mov %rsp, %rbp\n  .cfi_def_cfa_register %rbp\n  sub $320, %rsp\n"
    "  mov %rdi, -8(%rbp)\n  mov %rsi, -16(%rbp)\n  mov %rdx, -24(%rbp)\n  mov %rcx, -32(%rbp)\n"
    "  mov %r8, -40(%rbp)\n  mov %r9, -48(%rbp)\n  mov %r11, -56(%rbp)\n  mov %rax, -64(%rbp)\n"
    "  movdqu %xmm0, -80(%rbp)\n  movdqu %xmm1, -96(%rbp)\n  movdqu %xmm2, -112(%rbp)\n  movdqu %xmm3, -128(%rbp)\n"
    "  movdqu %xmm4, -144(%rbp)\n  movdqu %xmm5, -160(%rbp)\n  movdqu %xmm6, -176(%rbp)\n  movdqu %xmm7, -192(%rbp)\n"
    "  call gdiplus_lock_enter\n"
    "  mov -56(%rbp), %r11\n  cmpq $0, (%r11)\n  jne 1f\n"
    "  mov 8(%r11), %rdi\n  call gdiplus_lock_real\n  mov -56(%rbp), %r11\n  mov %rax, (%r11)\n"
    "1:\n  xor %ecx, %ecx\n"
    "2:\n  mov 16(%rbp,%rcx,8), %rax\n  mov %rax, (%rsp,%rcx,8)\n  inc %ecx\n  cmp $16, %ecx\n  jne 2b\n"
    "  mov -8(%rbp), %rdi\n  mov -16(%rbp), %rsi\n  mov -24(%rbp), %rdx\n  mov -32(%rbp), %rcx\n"
    "  mov -40(%rbp), %r8\n  mov -48(%rbp), %r9\n  mov -64(%rbp), %rax\n"
    "  movdqu -80(%rbp), %xmm0\n  movdqu -96(%rbp), %xmm1\n  movdqu -112(%rbp), %xmm2\n  movdqu -128(%rbp), %xmm3\n"
    "  movdqu -144(%rbp), %xmm4\n  movdqu -160(%rbp), %xmm5\n  movdqu -176(%rbp), %xmm6\n  movdqu -192(%rbp), %xmm7\n"
    "  mov -56(%rbp), %r11\n  call *(%r11)\n"
    "  mov %rax, -8(%rbp)\n  mov %rdx, -16(%rbp)\n  movdqu %xmm0, -80(%rbp)\n  movdqu %xmm1, -96(%rbp)\n"
    "  call gdiplus_lock_leave\n"
    "  mov -8(%rbp), %rax\n  mov -16(%rbp), %rdx\n  movdqu -80(%rbp), %xmm0\n  movdqu -96(%rbp), %xmm1\n"
    "  leave\n  .cfi_def_cfa %rsp, 8\n  ret\n  .cfi_endproc\n");

#define WRAP(name) __asm__( \
    ".text\n.globl " #name "\n.type " #name ", @function\n" #name ":\n" \
    "  .cfi_startproc\n  lea slot_" #name "(%rip), %r11\n  jmp gdiplus_lock_call\n  .cfi_endproc\n" \
    ".data\n.balign 8\nslot_" #name ": .quad 0, name_" #name "\n" \
    ".section .rodata\nname_" #name ": .asciz \"" #name "\"\n.text\n");
#include "names.h"
