/*
 * Not a stand-in: a lock for Mono's System.Drawing library, libgdiplus, which is not safe to call
 * from several threads at once. ORION runs each meter's window on its own thread: text drawn by
 * two windows at once corrupts the Pango font map all threads share (Pango warnings, then a crash
 * or a stalled window), and drawing on one thread while another thread, or the finalizer, frees
 * GDI+ objects corrupts the heap (seen under Mono; GDI+ on Windows has no such limit).
 * Built into libgdiplus-lock.so, which needs libgdiplus, and mapped in place of it by a Mono
 * config (MONO_CONFIG, see .ci/run): every Gdip call that names.h lists (libgdiplus's own Gdip
 * exports, listed by .ci/run with nm) runs one at a time, then returns what libgdiplus returned.
 * One trampoline a machine (x86-64, aarch64; the compiler picks) passes any call on, its registers
 * and stack arguments unchanged.
 */
#define _GNU_SOURCE
#include <dlfcn.h>
#include <pthread.h>

static pthread_mutex_t lock = PTHREAD_RECURSIVE_MUTEX_INITIALIZER_NP;

__attribute__((visibility("hidden"), used)) void gdiplus_lock_enter(void) { pthread_mutex_lock(&lock); }
__attribute__((visibility("hidden"), used)) void gdiplus_lock_leave(void) { pthread_mutex_unlock(&lock); }
__attribute__((visibility("hidden"), used)) void *gdiplus_lock_real(const char *name) { return dlsym(RTLD_NEXT, name); }

#if defined(__x86_64__)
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

#elif defined(__aarch64__)
/* x16 points at the call's slot {libgdiplus's function, its name}. The frame keeps the argument
 * registers x0-x8 and q0-q7 (x29-16 to x29-208, x16 at x29-72) and a copy of the caller's first
 * 16 stack words (at sp), where the real function looks for its stack arguments; x0, x1 and
 * q0-q3 carry the result past the unlock. */
__asm__(
    ".text\n"
    "gdiplus_lock_call:\n  .cfi_startproc\n"
    "  stp x29, x30, [sp, #-16]!\n  .cfi_def_cfa_offset 16\n  .cfi_offset 29, -16\n  .cfi_offset 30, -8\n"
    "  mov x29, sp\n  .cfi_def_cfa_register 29\n  sub sp, sp, #352\n"
    "  stp x0, x1, [x29, #-16]\n  stp x2, x3, [x29, #-32]\n  stp x4, x5, [x29, #-48]\n  stp x6, x7, [x29, #-64]\n"
    "  stp x8, x16, [x29, #-80]\n  stp q0, q1, [x29, #-112]\n  stp q2, q3, [x29, #-144]\n"
    "  stp q4, q5, [x29, #-176]\n  stp q6, q7, [x29, #-208]\n"
    "  bl gdiplus_lock_enter\n"
    "  ldr x16, [x29, #-72]\n  ldr x0, [x16]\n  cbnz x0, 1f\n"
    "  ldr x0, [x16, #8]\n  bl gdiplus_lock_real\n  ldr x16, [x29, #-72]\n  str x0, [x16]\n"
    "1:\n  add x10, x29, #16\n  mov x9, #0\n"
    "2:\n  ldr x11, [x10, x9, lsl #3]\n  str x11, [sp, x9, lsl #3]\n  add x9, x9, #1\n  cmp x9, #16\n  b.ne 2b\n"
    "  ldp x0, x1, [x29, #-16]\n  ldp x2, x3, [x29, #-32]\n  ldp x4, x5, [x29, #-48]\n  ldp x6, x7, [x29, #-64]\n"
    "  ldp x8, x16, [x29, #-80]\n  ldp q0, q1, [x29, #-112]\n  ldp q2, q3, [x29, #-144]\n"
    "  ldp q4, q5, [x29, #-176]\n  ldp q6, q7, [x29, #-208]\n"
    "  ldr x17, [x16]\n  blr x17\n"
    "  stp x0, x1, [x29, #-16]\n  stp q0, q1, [x29, #-112]\n  stp q2, q3, [x29, #-144]\n"
    "  bl gdiplus_lock_leave\n"
    "  ldp x0, x1, [x29, #-16]\n  ldp q0, q1, [x29, #-112]\n  ldp q2, q3, [x29, #-144]\n"
    "  mov sp, x29\n  ldp x29, x30, [sp], #16\n  .cfi_def_cfa 31, 0\n  ret\n  .cfi_endproc\n");

#define WRAP(name) __asm__( \
    ".text\n.globl " #name "\n.type " #name ", %function\n" #name ":\n" \
    "  .cfi_startproc\n  adrp x16, slot_" #name "\n  add x16, x16, :lo12:slot_" #name "\n  b gdiplus_lock_call\n  .cfi_endproc\n" \
    ".data\n.balign 8\nslot_" #name ": .quad 0, name_" #name "\n" \
    ".section .rodata\nname_" #name ": .asciz \"" #name "\"\n.text\n");

#else
#error "gdiplus-lock: no trampoline for this machine"
#endif
#include "names.h"
